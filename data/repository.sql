-- Repository tables the programs read and write, with the columns their SQL names, and the rows a
-- new repository holds.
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
  def_login_mode INTEGER,
  name VARCHAR(255)
);
-- A new repository holds one master row, with security off.
INSERT INTO master (id, security_on) VALUES (1, 0);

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
  extra_1 INTEGER,
  extra_2 INTEGER,
  extra_3 INTEGER,
  extra_4 INTEGER,
  extra_5 INTEGER,
  extra_6 INTEGER,
  user_level_id INTEGER,
  default_systemtype_id INTEGER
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
  description VARCHAR(255),
  type VARCHAR(255),
  input_mask VARCHAR(255),
  add_dt_stamp DATETIME,
  mod_dt_stamp DATETIME,
  sys_module VARCHAR(255),
  system_code VARCHAR(255)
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
  distinct_support INTEGER,
  license_level INTEGER,
  literals_support INTEGER,
  scalarfunc_support INTEGER,
  subquery_support INTEGER,
  groupby_support INTEGER,
  toprows_support INTEGER,
  maxrows_support INTEGER,
  storedproc_support INTEGER,
  can_pvs_auto_connect INTEGER,
  hidden INTEGER,
  conn_suffix VARCHAR(255),
  use_group_by_alias INTEGER,
  download_url VARCHAR(255)
);
-- The partner's database type (4, ODBC): the sign-on's database is a data source name.
INSERT INTO connection_type (id, name, format) VALUES (4, 'ODBC', 'DSN=%CAT%');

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
  extra_3_int INTEGER,
  systemtype_id INTEGER,
  date_format VARCHAR(50),
  time_format VARCHAR(50),
  datetime_format VARCHAR(50),
  datetime_delimeter VARCHAR(10)
);

CREATE TABLE container (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  description VARCHAR(255),
  connection_info_id INTEGER,
  source TEXT,
  is_join INTEGER,
  direct INTEGER,
  lookup TEXT,
  exec_pre_use_script TEXT,
  query_governor_limit INTEGER,
  prot_creator VARCHAR(255),
  prot_usage VARCHAR(255),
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
  udf_int_3 INTEGER,
  published INTEGER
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
  time_part INTEGER,
  ommit_in_group_by INTEGER,
  disabled INTEGER
);

CREATE TABLE instance (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  path VARCHAR(255),
  report_id INTEGER,
  run_by_id INTEGER,
  run_parameters TEXT,
  run_server_name VARCHAR(255),
  started_at DATETIME,
  completed_at DATETIME,
  exit_code INTEGER,
  error_desc TEXT,
  run_time_seconds INTEGER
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
  object_type_id INTEGER,
  deny_access INTEGER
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
  executionstatus TEXT,
  timelogged DATETIME,
  starttime DATETIME
);

-- Archived requests: the columns of request, which the archive queries copy with select *.
CREATE TABLE request_archive AS SELECT * FROM request WHERE 0;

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
  login_mode INTEGER,
  name2 VARCHAR(255),
  barred INTEGER
);

CREATE TABLE lseed (
  id INTEGER PRIMARY KEY,
  accesor_id INTEGER,
  run_obj_id INTEGER,
  parent_proc_id INTEGER,
  ws_name VARCHAR(255),
  ws_time DATETIME
);

CREATE TABLE user_level (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE bi_virtual_dongle (
  id INTEGER PRIMARY KEY,
  company_guid_key VARCHAR(255),
  expiry_seed VARCHAR(255)
);

CREATE TABLE company_dim (
  id INTEGER PRIMARY KEY,
  per1_start DATETIME,
  per1_end DATETIME,
  per2_start DATETIME,
  per2_end DATETIME,
  per3_start DATETIME,
  per3_end DATETIME,
  per4_start DATETIME,
  per4_end DATETIME,
  per5_start DATETIME,
  per5_end DATETIME,
  per6_start DATETIME,
  per6_end DATETIME,
  per7_start DATETIME,
  per7_end DATETIME,
  per8_start DATETIME,
  per8_end DATETIME,
  per9_start DATETIME,
  per9_end DATETIME,
  per10_start DATETIME,
  per10_end DATETIME,
  per11_start DATETIME,
  per11_end DATETIME,
  per12_start DATETIME,
  per12_end DATETIME,
  prior1_start DATETIME,
  prior1_end DATETIME,
  prior2_start DATETIME,
  prior2_end DATETIME,
  prior3_start DATETIME,
  prior3_end DATETIME,
  prior4_start DATETIME,
  prior4_end DATETIME,
  prior5_start DATETIME,
  prior5_end DATETIME,
  prior6_start DATETIME,
  prior6_end DATETIME,
  prior7_start DATETIME,
  prior7_end DATETIME,
  prior8_start DATETIME,
  prior8_end DATETIME,
  prior9_start DATETIME,
  prior9_end DATETIME,
  prior10_start DATETIME,
  prior10_end DATETIME,
  prior11_start DATETIME,
  prior11_end DATETIME,
  prior12_start DATETIME,
  prior12_end DATETIME
);

CREATE TABLE cost_code_dim (
  code VARCHAR(255) PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE hierarchy (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  active INTEGER
);

CREATE TABLE journals (
  id INTEGER PRIMARY KEY,
  company_id INTEGER,
  description VARCHAR(255),
  account_code VARCHAR(255),
  contra_account_code VARCHAR(255),
  cost_code VARCHAR(255),
  jrnl_date DATETIME,
  debit_amnt FLOAT,
  credit_amnt FLOAT,
  reference VARCHAR(255),
  period INTEGER,
  jrnl_year INTEGER,
  classification_jrnl INTEGER
);

CREATE TABLE layout_def (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  code VARCHAR(255),
  def_type VARCHAR(255),
  sort_sequence INTEGER
);

CREATE TABLE process_steps (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  description VARCHAR(255),
  functional_guid VARCHAR(255),
  parent_functional_guid VARCHAR(255),
  Status INTEGER,
  last_processed DATETIME
);

CREATE TABLE remote_data_collection_rq (
  id INTEGER PRIMARY KEY,
  contact_name VARCHAR(255),
  status INTEGER,
  requestor VARCHAR(255),
  email VARCHAR(255),
  return_email VARCHAR(255),
  post_url VARCHAR(255),
  etl_guid VARCHAR(255),
  request_id INTEGER,
  return_folder VARCHAR(255),
  extra_txt_1 VARCHAR(255),
  extra_txt_2 VARCHAR(255),
  extra_txt_3 VARCHAR(255),
  extra_lng_1 INTEGER
);

CREATE TABLE saas_addresstype (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_connection_info_customerror4unhandlederrors (
  id INTEGER PRIMARY KEY,
  fk_connection_info_id INTEGER,
  custom_description VARCHAR(255)
);

CREATE TABLE saas_connection_info_customerrorgroup (
  id INTEGER PRIMARY KEY,
  fk_connection_info_id INTEGER,
  custom_description VARCHAR(255)
);

CREATE TABLE saas_connection_info_customerrorgroupitems (
  id INTEGER PRIMARY KEY,
  fk_errorgroup_id INTEGER,
  ado_err_num INTEGER,
  native_err_num INTEGER,
  sqlstate_code VARCHAR(255)
);

CREATE TABLE saas_connection_info_customerrors (
  id INTEGER PRIMARY KEY,
  fk_connection_info_id INTEGER,
  ado_err_num INTEGER,
  native_err_num INTEGER,
  sqlstate_code VARCHAR(255),
  custom_description VARCHAR(255)
);

CREATE TABLE saas_connection_info_visualdescs (
  id INTEGER PRIMARY KEY,
  fk_connection_info_id INTEGER,
  titledesc VARCHAR(255),
  svr_alias VARCHAR(255),
  cat_alias VARCHAR(255),
  uid_alias VARCHAR(255),
  pswd_alias VARCHAR(255),
  svr_help VARCHAR(255),
  cat_help VARCHAR(255),
  uid_help VARCHAR(255),
  pswd_help VARCHAR(255),
  svr_default VARCHAR(255),
  cat_default VARCHAR(255),
  uid_default VARCHAR(255),
  pswd_default VARCHAR(255),
  hide_svr VARCHAR(255),
  hide_cat VARCHAR(255),
  hide_uid VARCHAR(255),
  hide_pswd VARCHAR(255)
);

CREATE TABLE saas_country (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_country_currency (
  id INTEGER PRIMARY KEY,
  fk_country_id INTEGER,
  fk_currencymaster_id INTEGER
);

CREATE TABLE saas_country_sitecurrency (
  id INTEGER PRIMARY KEY,
  fk_country_id INTEGER,
  fk_currencymaster_id INTEGER,
  fk_currency_id INTEGER
);

CREATE TABLE saas_currency (
  id INTEGER PRIMARY KEY,
  fk_country_id INTEGER,
  local_official_desc VARCHAR(255),
  international_official_desc VARCHAR(255),
  localdesc_display_R_or_L VARCHAR(255),
  intdesc_display_R_or_L VARCHAR(255),
  local_desc_single VARCHAR(255),
  local_desc_plural VARCHAR(255),
  international_desc_single VARCHAR(255),
  international_desc_plural VARCHAR(255)
);

CREATE TABLE saas_currency_pmtgwyhandler (
  id INTEGER PRIMARY KEY,
  fk_currencymaster_id INTEGER,
  dllname VARCHAR(255),
  classname VARCHAR(255)
);

CREATE TABLE saas_currencymaster (
  id INTEGER PRIMARY KEY,
  code VARCHAR(255),
  symbol VARCHAR(255),
  description VARCHAR(255)
);

CREATE TABLE saas_customer (
  id INTEGER PRIMARY KEY,
  firstname VARCHAR(255),
  lastname VARCHAR(255),
  fk_country_id INTEGER,
  fk_customertype_id INTEGER,
  fk_language_id INTEGER,
  telnr VARCHAR(255),
  faxnr VARCHAR(255),
  cellnr VARCHAR(255),
  email_addr VARCHAR(255),
  vat_nr VARCHAR(255),
  b_active VARCHAR(255),
  dt_stamp DATETIME,
  b_sendmarketinginfo INTEGER,
  countrycode_telnr VARCHAR(255),
  areacode_telnr VARCHAR(255),
  countrycode_faxnr VARCHAR(255),
  areacode_faxnr VARCHAR(255),
  b_trialcust INTEGER,
  dt_trialactivated DATETIME,
  trial_activationcode VARCHAR(255),
  where_heard_of_us VARCHAR(255),
  where_heard_of_us_freetext VARCHAR(255),
  security_question VARCHAR(255),
  security_question_answer VARCHAR(255)
);

CREATE TABLE saas_customer_accesor (
  id INTEGER PRIMARY KEY,
  fk_customer_id INTEGER,
  fk_accesor_id INTEGER,
  b_active INTEGER,
  dt_stamp DATETIME
);

CREATE TABLE saas_customer_address (
  id INTEGER PRIMARY KEY,
  fk_customer_id INTEGER,
  fk_address_type_id INTEGER,
  address_line1 VARCHAR(255),
  address_line2 VARCHAR(255),
  city VARCHAR(255),
  province VARCHAR(255),
  fk_country_id INTEGER,
  postalcode VARCHAR(255)
);

CREATE TABLE saas_customer_report_subs (
  id INTEGER PRIMARY KEY,
  fk_sale_id INTEGER,
  fk_payment_id INTEGER,
  fk_customer_id INTEGER,
  fk_product_id INTEGER,
  fk_report_id INTEGER,
  fk_subscription_unit_id INTEGER,
  valid_from DATETIME,
  valid_to DATETIME,
  valid_foruses INTEGER,
  usage_count INTEGER,
  dt_stamp DATETIME,
  subscription_units INTEGER,
  b_active INTEGER,
  fk_subscriptionfreetype_id INTEGER,
  is_free INTEGER
);

CREATE TABLE saas_customer_type (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_errlog (
  id INTEGER PRIMARY KEY,
  Login_id INTEGER,
  Err_Num INTEGER,
  Err_Desc VARCHAR(255),
  Err_Src VARCHAR(255),
  Err_Rep VARCHAR(255),
  Err_Trac VARCHAR(255),
  Err_Ver VARCHAR(255)
);

CREATE TABLE saas_language (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_paymentmethod (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_paymentprocessor (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_payments (
  id INTEGER PRIMARY KEY,
  fk_sale_id INTEGER,
  fk_paymentmethod_id INTEGER,
  fk_paymentprocessor_id INTEGER,
  sprocessor_ref VARCHAR(255),
  pmt_date DATETIME,
  pmt_amount FLOAT,
  dt_stamp DATETIME,
  fk_capturedby_accessor_id INTEGER,
  pmt_gwy VARCHAR(255)
);

CREATE TABLE saas_paymentstatus (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_product (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  description VARCHAR(255),
  visual_htmltag VARCHAR(255),
  fk_report_id INTEGER,
  dt_stamp DATETIME,
  b_active VARCHAR(255)
);

CREATE TABLE saas_productprice (
  id INTEGER PRIMARY KEY,
  fk_product_id INTEGER,
  fk_currencymaster_id INTEGER,
  fk_currency_id INTEGER,
  fk_country_id INTEGER,
  fk_subscription_unit_id INTEGER,
  fk_subscription_type_id INTEGER,
  price FLOAT,
  effective_date DATETIME,
  dt_stamp DATETIME
);

CREATE TABLE saas_purchasemethod (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_report_additionaldetail (
  id INTEGER PRIMARY KEY,
  fk_report_id INTEGER,
  average_runtime_secs FLOAT
);

CREATE TABLE saas_sales (
  id INTEGER PRIMARY KEY,
  fk_customer_id INTEGER,
  fk_purchasemethod_id INTEGER,
  fk_currencymaster_id INTEGER,
  fk_currency_id INTEGER,
  sale_date DATETIME,
  paymentorcomplete_date DATETIME,
  sale_note VARCHAR(255),
  sale_nr VARCHAR(255),
  total_amt FLOAT,
  dt_stamp DATETIME,
  fk_sale_status_id INTEGER,
  fk_capturedby_accessor_id INTEGER,
  recurringsub_transactionid VARCHAR(255),
  recurringsub_nrmonths VARCHAR(255),
  fk_subscription_type_id INTEGER,
  fk_subscriptionfreetype_id INTEGER
);

CREATE TABLE saas_salesitems (
  id INTEGER PRIMARY KEY,
  fk_sales_id INTEGER,
  fk_product_id INTEGER,
  fk_subscriptionpackage_id INTEGER,
  fk_subscription_unit_id INTEGER,
  sale_units INTEGER,
  line_price FLOAT,
  price_per_unit FLOAT,
  fk_subscriptionfreetype_id INTEGER,
  is_free VARCHAR(255),
  dt_stamp DATETIME
);

CREATE TABLE saas_salestatus (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_software_install (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  description VARCHAR(255),
  url VARCHAR(255),
  vendor VARCHAR(255),
  install_params VARCHAR(255)
);

CREATE TABLE saas_subscription_usage (
  id INTEGER PRIMARY KEY,
  fk_subscription_id INTEGER,
  date_used DATETIME
);

CREATE TABLE saas_subscriptionfreetypes (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_subscriptionpackage (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  fk_product_id INTEGER,
  fk_report_id INTEGER,
  fk_country_id INTEGER,
  fk_currency_id INTEGER,
  b_active INTEGER,
  is_free INTEGER,
  fk_subscriptionfreetype_id INTEGER
);

CREATE TABLE saas_subscriptiontype (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_subscriptionunit (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE saas_systemtype (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255)
);

CREATE TABLE simple_schedule (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  report_id INTEGER,
  sched_parameters VARCHAR(255),
  sched_hours VARCHAR(255),
  sched_days VARCHAR(255),
  last_requested_run DATETIME,
  last_request_id INTEGER,
  disabled INTEGER,
  diable_type INTEGER,
  output_format INTEGER
);

CREATE TABLE software_package_type (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  guid_key VARCHAR(255),
  code VARCHAR(255),
  connection_type_id INTEGER,
  auto_conn_server_default VARCHAR(255),
  auto_conn_catalog_default VARCHAR(255),
  auto_conn_user_default VARCHAR(255),
  auto_conn_password_default VARCHAR(255),
  auto_conn_use_auto_create_pvdb INTEGER,
  metadata_cab VARCHAR(255),
  templates_cab VARCHAR(255),
  etl_metadata_ver INTEGER,
  audit_year_required INTEGER,
  audit_period1_derivation VARCHAR(255),
  audit_period2_derivation VARCHAR(255),
  audit_period3_derivation VARCHAR(255),
  audit_period4_derivation VARCHAR(255),
  audit_period5_derivation VARCHAR(255),
  audit_period6_derivation VARCHAR(255),
  audit_period7_derivation VARCHAR(255),
  audit_period8_derivation VARCHAR(255),
  audit_period9_derivation VARCHAR(255),
  audit_period10_derivation VARCHAR(255),
  audit_period11_derivation VARCHAR(255),
  audit_period12_derivation VARCHAR(255),
  audit_period13_derivation VARCHAR(255),
  audit_prior1_derivation VARCHAR(255),
  audit_prior2_derivation VARCHAR(255),
  audit_prior3_derivation VARCHAR(255),
  audit_prior4_derivation VARCHAR(255),
  audit_prior5_derivation VARCHAR(255),
  audit_prior6_derivation VARCHAR(255),
  audit_prior7_derivation VARCHAR(255),
  audit_prior8_derivation VARCHAR(255),
  audit_prior9_derivation VARCHAR(255),
  audit_prior10_derivation VARCHAR(255),
  audit_prior11_derivation VARCHAR(255),
  audit_prior12_derivation VARCHAR(255),
  audit_prior13_derivation VARCHAR(255),
  audit_prior_prior1_derivation VARCHAR(255),
  audit_prior_prior2_derivation VARCHAR(255),
  audit_prior_prior3_derivation VARCHAR(255),
  audit_prior_prior4_derivation VARCHAR(255),
  audit_prior_prior5_derivation VARCHAR(255),
  audit_prior_prior6_derivation VARCHAR(255),
  audit_prior_prior7_derivation VARCHAR(255),
  audit_prior_prior8_derivation VARCHAR(255),
  audit_prior_prior9_derivation VARCHAR(255),
  audit_prior_prior10_derivation VARCHAR(255),
  audit_prior_prior11_derivation VARCHAR(255),
  audit_prior_prior12_derivation VARCHAR(255),
  audit_prior_prior13_derivation VARCHAR(255),
  variable1_derivation VARCHAR(255),
  variable2_derivation VARCHAR(255),
  variable3_derivation VARCHAR(255),
  variable4_derivation VARCHAR(255),
  variable5_derivation VARCHAR(255),
  variable6_derivation VARCHAR(255),
  variable7_derivation VARCHAR(255),
  variable8_derivation VARCHAR(255),
  variable9_derivation VARCHAR(255),
  variable10_derivation VARCHAR(255),
  variable11_derivation VARCHAR(255),
  variable12_derivation VARCHAR(255),
  variable13_derivation VARCHAR(255),
  variable14_derivation VARCHAR(255),
  variable15_derivation VARCHAR(255),
  variable16_derivation VARCHAR(255),
  variable17_derivation VARCHAR(255),
  variable18_derivation VARCHAR(255),
  variable19_derivation VARCHAR(255),
  variable20_derivation VARCHAR(255),
  allow_load_prior_from_diff_db INTEGER,
  journal_export_format VARCHAR(255),
  remote_data_collect_guid VARCHAR(255),
  extra_int_1 INTEGER,
  extra_int_2 INTEGER,
  extra_int_3 INTEGER,
  extra_int_4 INTEGER
);

CREATE TABLE working_set (
  id INTEGER PRIMARY KEY,
  name VARCHAR(255),
  guid_key VARCHAR(255),
  auto_conn_server VARCHAR(255),
  auto_conn_catalog VARCHAR(255),
  auto_conn_user VARCHAR(255),
  auto_conn_password VARCHAR(255),
  auto_conn_server_prior VARCHAR(255),
  auto_conn_catalog_prior VARCHAR(255),
  auto_conn_user_prior VARCHAR(255),
  auto_conn_password_prior VARCHAR(255),
  software_package_type_id INTEGER,
  rep_metadata_connection_catalog VARCHAR(255),
  etl_metadata_connection_catalog VARCHAR(255),
  dw_connection_catalog VARCHAR(255),
  dw_connection_server VARCHAR(255),
  dw_user VARCHAR(255),
  dw_password VARCHAR(255),
  cubes_path VARCHAR(255),
  transactions_included VARCHAR(255),
  report_hierarchy_code VARCHAR(255),
  dw_connection_type_id INTEGER,
  auditor_firm VARCHAR(255),
  auditor_manager VARCHAR(255),
  audited_company VARCHAR(255),
  audit_start_date VARCHAR(255),
  audit_end_date VARCHAR(255),
  audit_year INTEGER,
  pvs_ddf_path VARCHAR(255),
  pvs_dat_path VARCHAR(255),
  pvs_use_server INTEGER,
  pvs_server_admin_user VARCHAR(255),
  pvs_server_admin_user_password VARCHAR(255),
  pvs_ddf_path_prior VARCHAR(255),
  pvs_dat_path_prior VARCHAR(255),
  pvs_use_server_prior INTEGER,
  pvs_server_admin_user_prior VARCHAR(255),
  pvs_server_admin_user_password_prior VARCHAR(255),
  load_prior_from_diff_db INTEGER,
  load_current_from_prior INTEGER,
  load_prior_from_current INTEGER,
  pri_cont_name VARCHAR(255),
  pri_cont_email VARCHAR(255),
  rdc_use INTEGER,
  rdc_email VARCHAR(255),
  rdc_return_email VARCHAR(255),
  rdc_msg_body VARCHAR(255),
  rdc_post_url VARCHAR(255),
  extra_vchar_1 VARCHAR(255),
  extra_vchar_2 VARCHAR(255),
  extra_vchar_3 VARCHAR(255),
  extra_vchar_4 VARCHAR(255),
  extra_vchar_5 VARCHAR(255),
  extra_int_1 INTEGER,
  extra_int_2 INTEGER,
  extra_memo_1 VARCHAR(255),
  extra_int_3 INTEGER
);

CREATE TABLE account_dim (
  account_code VARCHAR(255) PRIMARY KEY,
  account_type VARCHAR(255)
);

CREATE TABLE general_ledger_fact (
  account_code VARCHAR(255),
  act_opening FLOAT,
  act_per1 FLOAT,
  act_per2 FLOAT,
  act_per3 FLOAT,
  act_per4 FLOAT,
  act_per5 FLOAT,
  act_per6 FLOAT,
  act_per7 FLOAT,
  act_per8 FLOAT,
  act_per9 FLOAT,
  act_per10 FLOAT,
  act_per11 FLOAT,
  act_per12 FLOAT,
  act_per13 FLOAT,
  act_movement FLOAT,
  act_closing FLOAT,
  prior_opening FLOAT,
  prior_per1 FLOAT,
  prior_per2 FLOAT,
  prior_per3 FLOAT,
  prior_per4 FLOAT,
  prior_per5 FLOAT,
  prior_per6 FLOAT,
  prior_per7 FLOAT,
  prior_per8 FLOAT,
  prior_per9 FLOAT,
  prior_per10 FLOAT,
  prior_per11 FLOAT,
  prior_per12 FLOAT,
  prior_per13 FLOAT,
  prior_movement FLOAT,
  prior_closing FLOAT
);

-- Licence counts and workstation columns the License Manager (PLCompany, PLLicence) reads and clears.
ALTER TABLE company ADD COLUMN hash VARCHAR(255);
ALTER TABLE company ADD COLUMN pr1_licenses INTEGER;
ALTER TABLE company ADD COLUMN oth1_licenses INTEGER;
ALTER TABLE licence ADD COLUMN last_accessed DATETIME;

-- Rights the security manager keeps per role: acl rows name a secured object and action, ace rows
-- give them to a role.
ALTER TABLE acl ADD COLUMN name VARCHAR(255);
ALTER TABLE acl ADD COLUMN function_id INTEGER;
ALTER TABLE acl ADD COLUMN restrictive INTEGER;
ALTER TABLE ace ADD COLUMN name VARCHAR(255);
ALTER TABLE ace ADD COLUMN role_id INTEGER;

-- Reports a tenant may reach (tenant_access rows of object type 6, a report).
CREATE VIEW vw_tenant_report_acc AS SELECT tenant_id, object_id FROM tenant_access WHERE object_type_id = 6;

-- Report settings and folder-membership stamps the report lists (018 DetailedReportList) read.
ALTER TABLE report ADD COLUMN auto_format_sheet_1 INTEGER;
ALTER TABLE report ADD COLUMN hide_sheet_1 INTEGER;
ALTER TABLE report ADD COLUMN protect_book INTEGER;
ALTER TABLE report ADD COLUMN retain_run_instances INTEGER;
ALTER TABLE report ADD COLUMN instance_audit INTEGER;
ALTER TABLE report ADD COLUMN add_dt_stamp DATETIME;
ALTER TABLE report ADD COLUMN mod_dt_stamp DATETIME;
ALTER TABLE report ADD COLUMN output_to INTEGER;
ALTER TABLE report ADD COLUMN close_on_completion INTEGER;
ALTER TABLE report ADD COLUMN book_pswd VARCHAR(255);
ALTER TABLE report ADD COLUMN sys_module VARCHAR(255);
ALTER TABLE report ADD COLUMN system_code VARCHAR(255);
ALTER TABLE report ADD COLUMN udf_int_2 INTEGER;
ALTER TABLE report ADD COLUMN udf_chr_3 VARCHAR(255);
ALTER TABLE report ADD COLUMN extra_1 VARCHAR(255);
ALTER TABLE report ADD COLUMN extra_3 VARCHAR(255);
ALTER TABLE report ADD COLUMN extra_4 VARCHAR(255);
ALTER TABLE report ADD COLUMN extra_5 VARCHAR(255);
ALTER TABLE report ADD COLUMN extra_int_2 INTEGER;
ALTER TABLE report ADD COLUMN extra_int_3 INTEGER;
ALTER TABLE report ADD COLUMN extra_int_4 INTEGER;
ALTER TABLE report ADD COLUMN extra_int_5 INTEGER;
ALTER TABLE group_detail ADD COLUMN add_dt_stamp DATETIME;
ALTER TABLE group_detail ADD COLUMN mod_dt_stamp DATETIME;

-- Request-queue columns the request lists and status changes (018 ReportRequest) read and write.
ALTER TABLE request ADD COLUMN completiontime DATETIME;
ALTER TABLE request ADD COLUMN errdescription TEXT;
ALTER TABLE request ADD COLUMN errnumber INTEGER;
ALTER TABLE request ADD COLUMN instanceid INTEGER;
ALTER TABLE request ADD COLUMN outputfile VARCHAR(255);
ALTER TABLE request ADD COLUMN processserver VARCHAR(255);
ALTER TABLE request ADD COLUMN processid INTEGER;
ALTER TABLE request ADD COLUMN excelprocessid INTEGER;
ALTER TABLE request ADD COLUMN requestterminate INTEGER;
ALTER TABLE request ADD COLUMN shell_extra VARCHAR(255);
ALTER TABLE request ADD COLUMN repos_code VARCHAR(255);
