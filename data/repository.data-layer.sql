-- Repository tables read and written by the data layer (FENVELIN entities, the security manager
-- and the report metadata reader).
CREATE TABLE tenant (id INTEGER PRIMARY KEY, code VARCHAR(50), name VARCHAR(255), integrated_app_identifier VARCHAR(255));
CREATE TABLE role (id INTEGER PRIMARY KEY, name VARCHAR(255), access_mode INTEGER, object_access_mode INTEGER, admint_access_mode INTEGER, admint_object_access_mode INTEGER, extra_1 INTEGER, extra_2 INTEGER, extra_3 INTEGER, extra_4 INTEGER, extra_5 INTEGER);
CREATE TABLE tenant_roles (id INTEGER PRIMARY KEY, tenant_id INTEGER, role_id INTEGER);
CREATE TABLE accesor (id INTEGER PRIMARY KEY, name VARCHAR(255), pswd VARCHAR(255), type_id INTEGER, barred INTEGER, extra_1 INTEGER);
CREATE TABLE role_assign (id INTEGER PRIMARY KEY, name VARCHAR(255), role_id INTEGER, accesor_id INTEGER);
CREATE TABLE tenant_accesors (id INTEGER PRIMARY KEY, tenant_id INTEGER, accesor_id INTEGER);
CREATE TABLE dataentityaudit (id INTEGER PRIMARY KEY, tbl VARCHAR(255), fld VARCHAR(255), data_type VARCHAR(1), audit_date DATETIME, accesor_id INTEGER, entity_id INTEGER, audit_action VARCHAR(1), val_num INTEGER, val_float FLOAT, val_str VARCHAR(255), val_date DATETIME);
CREATE TABLE connection_type (id INTEGER PRIMARY KEY, name VARCHAR(255), format VARCHAR(255), sql_standard_id INTEGER, date_format VARCHAR(100), time_format VARCHAR(100), datetime_format VARCHAR(100), datetime_delimeter VARCHAR(10), distinct_support INTEGER);
CREATE TABLE connection_info (id INTEGER PRIMARY KEY, name VARCHAR(255), connection_type_id INTEGER, server VARCHAR(255), catalog VARCHAR(255), uid VARCHAR(255), pwd VARCHAR(255));
CREATE TABLE container (id INTEGER PRIMARY KEY, name VARCHAR(255), source TEXT, is_join INTEGER, connection_info_id INTEGER);
CREATE TABLE expression (id INTEGER PRIMARY KEY, name VARCHAR(255), source TEXT, is_raw_field INTEGER, adType INTEGER, lookup_type INTEGER, lookup TEXT, container_id INTEGER);
CREATE TABLE report (id INTEGER PRIMARY KEY, name VARCHAR(255), description VARCHAR(255), output_template VARCHAR(255), post_macros VARCHAR(255), run_addins VARCHAR(255), consolidator INTEGER);
CREATE TABLE report_entity (id INTEGER PRIMARY KEY, report_id INTEGER, report_entity_type_id INTEGER, entity_id INTEGER, sequence_id INTEGER, name VARCHAR(255), operator_id INTEGER, comparator VARCHAR(255), filt_type INTEGER, aggregator INTEGER, boolean_or_filter INTEGER, pre_logic_breaker INTEGER, suf_logic_breaker INTEGER);
CREATE TABLE groups (id INTEGER PRIMARY KEY, name VARCHAR(255));
CREATE TABLE group_detail (id INTEGER PRIMARY KEY, group_id INTEGER, member_id INTEGER, member_type INTEGER);
