-- Repository tables the programs read and write, with the columns their SQL names.
CREATE TABLE master (
  id INTEGER PRIMARY KEY,
  xls BLOB,
  metabase_version INTEGER,
  security_on INTEGER,
  security_paradigm INTEGER,
  pswd VARCHAR(255),
  node_name VARCHAR(255),
  oem_system_id VARCHAR(255),
  last_newreport_autoimportdate DATETIME,
  def_login_mode INTEGER
);

CREATE TABLE company (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  serial_number VARCHAR(255),
  licences INTEGER,
  svd VARCHAR(255),
  xlt VARCHAR(255),
  std_licenses INTEGER,
  etl_licenses INTEGER,
  olap_licenses INTEGER,
  genie_licenses INTEGER,
  saas_licenses INTEGER,
  web_licenses INTEGER,
  sec_licenses INTEGER,
  oth3_licenses VARCHAR(255),
  last_accessed DATETIME
);

CREATE TABLE accesor (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  pswd VARCHAR(255),
  type_id INTEGER,
  barred INTEGER,
  extra_1 INTEGER
);

CREATE TABLE role (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  optional INTEGER,
  access_mode INTEGER,
  object_access_mode INTEGER,
  admint_access_mode INTEGER,
  admint_object_access_mode INTEGER,
  extra_1 VARCHAR(255),
  extra_2 VARCHAR(255),
  extra_3 VARCHAR(255),
  extra_4 INTEGER,
  extra_5 INTEGER
);

CREATE TABLE role_assign (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  role_id INTEGER,
  accesor_id INTEGER
);

CREATE TABLE acl (
  id INTEGER PRIMARY KEY,
  object_id INTEGER,
  object_type_id INTEGER
);

CREATE TABLE ace (
  id INTEGER PRIMARY KEY,
  acl_id INTEGER,
  accesor_id INTEGER,
  access_mode INTEGER
);

CREATE TABLE groups (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  description VARCHAR(255)
);

CREATE TABLE group_detail (
  id INTEGER PRIMARY KEY,
  group_id INTEGER,
  member_id INTEGER,
  member_type INTEGER
);

CREATE TABLE connection_type (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  format VARCHAR(255),
  driver_name VARCHAR(255),
  sql_standard_id INTEGER,
  supports_async_exec INTEGER,
  olap_type_id INTEGER,
  cahce_db_type_id INTEGER,
  left_join_supp_cnt INTEGER,
  add_flags VARCHAR(255),
  svr_alias VARCHAR(255),
  cat_alias VARCHAR(255),
  uid_alias VARCHAR(255),
  pswd_alias VARCHAR(255),
  date_format VARCHAR(50),
  time_format VARCHAR(50),
  datetime_format VARCHAR(50),
  datetime_delimeter VARCHAR(10),
  distinct_support INTEGER
);

CREATE TABLE connection_info (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  connection_type_id INTEGER,
  server VARCHAR(255),
  catalog VARCHAR(255),
  uid VARCHAR(255),
  pwd VARCHAR(255),
  source VARCHAR(255),
  code VARCHAR(255),
  cube_name VARCHAR(255),
  exec_script_on_connect TEXT,
  is_pvs_auto_connect INTEGER,
  can_pvs_auto_connect INTEGER,
  use_date_time_format INTEGER,
  use_variable_caching INTEGER,
  extra_1_int INTEGER,
  extra_2_int INTEGER,
  extra_3_int INTEGER
);

CREATE TABLE container (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  connection_info_id INTEGER,
  source TEXT,
  is_join INTEGER,
  direct INTEGER,
  lookup TEXT,
  exec_pre_use_script TEXT,
  query_governor_limit INTEGER,
  prot_creator VARCHAR(255),
  prot_stamp VARCHAR(255),
  extra_1 VARCHAR(255),
  extra_int_1 INTEGER
);

CREATE TABLE expression (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  container_id INTEGER,
  source TEXT,
  use_display INTEGER,
  use_filter INTEGER,
  use_group INTEGER,
  use_sort INTEGER,
  use_aggregate INTEGER,
  use_dropdown INTEGER,
  adtype INTEGER,
  input_mask VARCHAR(255),
  is_raw_field INTEGER,
  lookup TEXT,
  lookup_type INTEGER
);

CREATE TABLE report (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  description TEXT,
  report_code VARCHAR(255),
  consolidator INTEGER,
  output_template VARCHAR(255),
  run_addins INTEGER,
  render_method INTEGER,
  distinct_rows INTEGER,
  params_to_sheet_2 INTEGER,
  post_macros TEXT,
  locked INTEGER,
  locked_pswd VARCHAR(255),
  unlock_report_on_copy INTEGER,
  functional_guid VARCHAR(50),
  access_level INTEGER,
  cube_file VARCHAR(255),
  top_rows INTEGER,
  show_in_pastel INTEGER,
  last_refresh_dt_stamp DATETIME,
  pump_key_fields TEXT,
  pump_post_scripts TEXT,
  pump_targ_conn_name VARCHAR(255),
  pump_targ_ddl_create TEXT,
  pump_targ_object_check_exist TEXT,
  pump_targ_sql TEXT,
  pump_targ_truncate_first INTEGER,
  pump_target_action INTEGER,
  extra_2 VARCHAR(255),
  extra_int_1 INTEGER,
  udf_chr_1 VARCHAR(255),
  udf_chr_2 VARCHAR(255),
  udf_int_1 INTEGER,
  udf_int_3 INTEGER
);

CREATE TABLE report_entity (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  report_id INTEGER,
  entity_id INTEGER,
  report_entity_type_id INTEGER,
  sequence_id INTEGER,
  operator_id INTEGER,
  comparator TEXT,
  aggregator INTEGER,
  boolean_or_filter INTEGER,
  pre_logic_breaker INTEGER,
  suf_logic_breaker INTEGER,
  descending INTEGER,
  filt_type INTEGER,
  dimension_id INTEGER,
  dimension_type INTEGER,
  level INTEGER,
  time_part INTEGER
);

CREATE TABLE tenant (
  id INTEGER PRIMARY KEY,
  code VARCHAR(255),
  name VARCHAR(255),
  metabase VARCHAR(255),
  integrated_app_identifier VARCHAR(255)
);

CREATE TABLE tenant_access (
  id INTEGER PRIMARY KEY,
  tenant_id INTEGER,
  object_id INTEGER,
  object_type_id INTEGER
);

CREATE TABLE request (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  reportid INTEGER,
  tenant_id INTEGER,
  username VARCHAR(255),
  userpassword VARCHAR(255),
  parameterstring TEXT,
  fileformat VARCHAR(50),
  externaldatafile VARCHAR(255),
  deliverymethod VARCHAR(50),
  scheduledfor DATETIME,
  sysmachine VARCHAR(255),
  sysuser VARCHAR(255),
  sysapp VARCHAR(255),
  status INTEGER,
  executionstatus INTEGER,
  timelogged DATETIME,
  starttime DATETIME
);

CREATE TABLE tenant_roles (
  id INTEGER PRIMARY KEY,
  tenant_id INTEGER,
  role_id INTEGER
);

CREATE TABLE tenant_accesors (
  id INTEGER PRIMARY KEY,
  tenant_id INTEGER,
  accesor_id INTEGER
);

CREATE TABLE dataentityaudit (
  id INTEGER PRIMARY KEY,
  tbl VARCHAR(255),
  fld VARCHAR(255),
  data_type VARCHAR(1),
  audit_date DATETIME,
  accesor_id INTEGER,
  entity_id INTEGER,
  audit_action VARCHAR(1),
  val_num INTEGER,
  val_float FLOAT,
  val_str VARCHAR(255),
  val_date DATETIME
);

CREATE TABLE tenant_conn_cache (
  id INTEGER PRIMARY KEY,
  tenant_id INTEGER,
  conn_type_id INTEGER,
  db_server VARCHAR(255),
  db_catalog VARCHAR(255),
  db_uid VARCHAR(255),
  db_pswd VARCHAR(255)
);

CREATE TABLE public_holiday (
  id INTEGER PRIMARY KEY,
  name VARCHAR(100),
  day INTEGER,
  month INTEGER,
  years VARCHAR(50)
);

CREATE TABLE ixmerix_public_holiday (
  id INTEGER PRIMARY KEY,
  name VARCHAR(100),
  day INTEGER,
  month INTEGER,
  years VARCHAR(50)
);

CREATE TABLE licence (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  lic_type INTEGER,
  login_mode INTEGER
);

-- Folder columns the group entity (CSAASGroup) maps.
ALTER TABLE groups ADD COLUMN type VARCHAR(255);
ALTER TABLE groups ADD COLUMN input_mask VARCHAR(255);
ALTER TABLE groups ADD COLUMN add_dt_stamp DATETIME;
ALTER TABLE groups ADD COLUMN mod_dt_stamp DATETIME;
ALTER TABLE groups ADD COLUMN sys_module VARCHAR(255);
ALTER TABLE groups ADD COLUMN system_code VARCHAR(255);
