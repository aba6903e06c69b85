-- The product's schema in PostgreSQL's dialect: the tables and columns that the jobs touch.
-- Loaded by db/start-db.sh, which then loads stubs/sqlserver.sql.
drop schema if exists public cascade;
create schema public;

-- Messages of the message box (001 cErr.pop_OlMsg_fromDB).
create table sys_ol_messages (
  msg_id int not null,
  msg_language int not null,
  msg_caption varchar(255),
  msg_const varchar(100),
  msg_severe int,
  msg_style int,
  msg_text varchar(2000),
  primary key (msg_id, msg_language)
);

-- Objects of the product tree and their history (003 EvlaTro, 005 QpackDocGen).
create table users (
  id serial primary key,
  user_name varchar(50) not null,
  user_pwd varchar(50),
  first_name varchar(50),
  last_name varchar(50),
  email varchar(100),
  user_preview text
);

create table project_version (
  version_id serial primary key,
  project_id int,
  ver_major int,
  ver_minor int
);

create table project_users (
  project_id int,
  user_id int,
  group_id int
);

create table objects (
  id serial primary key,
  project_id int,
  obj_key varchar(50),
  obj_type varchar(20),
  obj_name varchar(255),
  obj_description text,
  obj_status varchar(20),
  obj_version int,
  obj_priority varchar(20),
  obj_category varchar(20),
  obj_comment text,
  approved_by varchar(50),
  assigned_to int default 0,
  due_date timestamp,
  start_date timestamp,
  lock_user int default 0,
  obj_ver_release int default 0,
  obj_ver_build int default 0,
  obj_chart text,
  obj_dbchart text,
  obj_netchart text,
  version_label varchar(50),
  effort_estimation float default 0,
  earned_value int default 0,
  created_by int default 0,
  created_date timestamp default localtimestamp,
  updated_by int default 0,
  updated_date timestamp default localtimestamp,
  obj_order int default 0,
  pf_parent int default 0,
  notif_parent int default 0,
  text_color int default 0,
  is_bold int default 0,
  is_solution int default 0,
  pinedit_ind int default 0,
  cs1 varchar(255), cs2 varchar(255), cs3 varchar(255), cs4 varchar(255), cs5 varchar(255),
  cs6 varchar(255), cs7 varchar(255), cs8 timestamp, cs9 timestamp, cs10 varchar(255),
  cs11 varchar(255), cs12 varchar(255), cs13 varchar(255), cs14 varchar(255), cs15 varchar(255),
  cs43 text
);

-- The copy of an object taken when it is locked; history compares a save with it.
create table object_temp (like objects);

-- Where each object stands in the tree of each version.
create table objects_ver_view (
  id int,
  view_version int,
  original_id int,
  parent_original_id int,
  action_type varchar(20)
);

create table sys_history (
  id serial primary key,
  change_no int,
  changecomment text,
  fieldname varchar(100),
  newvalue text,
  obj_id int,
  obj_version varchar(50),
  originalvalue text,
  project_id int,
  tablechanged varchar(50),
  userchangedby int,
  column_name varchar(100),
  timedone timestamp default localtimestamp
);

create table sys_ref_values (
  table_code varchar(50),
  ref_language int default 1,
  code varchar(50),
  description varchar(255),
  is_default int default 0,
  user_def_code varchar(50),
  updated_date timestamp default localtimestamp,
  show_ind int default 1,
  is_complete int default 0,
  is_active int default 1,
  item_order int default 0,
  is_freeze int default 0,
  earned_value int default 0
);

create table attachments (
  id serial primary key,
  attach_name varchar(255),
  attach_path varchar(255),
  attach_type varchar(20),
  attach_description text,
  obj_id int,
  obj_type varchar(20)
);

create table attachments_ver_view (id int, obj_id int, view_version int, action_type varchar(20), obj_type varchar(20));
create table steps (id serial primary key, obj_id int, obj_type varchar(20), step_no int);
create table defects_ver_view (id int, obj_id int, view_version int, original_id int, action_type varchar(20));

-- The stored procedure ins_obj_temp: copies an object's row into OBJECT_TEMP.
create function ins_obj_temp(obj int) returns void language sql as $$
  delete from object_temp where id = obj;
  insert into object_temp select * from objects where id = obj;
$$;

-- Object types and their tabs.
create table obj_type (
  obj_type varchar(20) primary key,
  default_desc text default '',
  user_prefix varchar(20) default '',
  lock_image_id int default 0,
  unlock_image_id int default 0,
  system_lock_image_id int default 0,
  default_entity int default 0,
  ref_category varchar(50),
  ref_status varchar(50),
  is_activity int default 0
);
create table obj_type_tabs (obj_type varchar(20), tab_name varchar(50), tab_order int, edit_type varchar(20));

-- Screens, permissions and process flow.
create table screen_controls (
  id serial primary key,
  frm_name varchar(50),
  entity_id int,
  control_name varchar(50),
  show_permission int default 0,
  obj_type varchar(20),
  show_processflow int default 0,
  ref_table varchar(50)
);
create table group_controls (control_id int, group_id int, permission varchar(10));
create table process_flow (id serial primary key, ctrl_id int, from_val varchar(50), to_val varchar(50), obj_type varchar(20), item_id int);
create table group_process_flow (process_flow_id int, group_id int, permission int);

-- Saved filters and the grid columns that their tables show.
create table filters (
  id serial primary key,
  project_id int,
  filter_name varchar(255),
  filter_type int,
  filter_xml text,
  filter_qry text
);
create table sys_grid_columns (
  id serial primary key,
  frm_name varchar(50),
  grd_name varchar(50),
  grd_column_name varchar(50),
  col_caption varchar(100),
  col_show varchar(5) default 'Y',
  grid_order int default 0,
  col_ref_table varchar(50)
);
create table defects (
  id serial primary key,
  obj_id int,
  defect_key varchar(50),
  defect_name varchar(255),
  defect_type varchar(20),
  defect_status varchar(20),
  defect_category varchar(20),
  defect_priority varchar(20),
  defect_severity varchar(20),
  reported_view int default 1,
  assigned_to int default 0,
  detected_by int default 0,
  detection_date timestamp,
  due_date timestamp,
  start_date timestamp,
  updated_by int default 0,
  updated_date timestamp default localtimestamp,
  found_version varchar(50),
  target_version varchar(50),
  fixed_version varchar(50),
  effort_estimation float default 0,
  earned_value int default 0,
  pf_parent int default 0,
  notif_parent int default 0,
  cs1 varchar(255), cs2 varchar(255), cs3 varchar(255), cs4 varchar(255), cs5 varchar(255),
  cs6 varchar(255), cs7 varchar(255), cs8 timestamp, cs9 timestamp, cs10 varchar(255),
  cs15 text
);
create table source_ver_view (id int, obj_id int, view_version int, action_type varchar(20), obj_type varchar(20));

-- Test runs.
create table test_exec (id serial primary key, test_case_id int, test_exec_id int);
create table test_run_cases (id serial primary key, executionset_id int, testcase_status varchar(20));
create table test_run_steps (id serial primary key, defect_id int, test_case_id int);
create table item_data (
  id serial primary key,
  project_id int,
  obj_type varchar(20),
  column_name varchar(50),
  item_data_name varchar(100),
  ref_table varchar(50),
  isfilter int default 0,
  ishistory int default 0,
  is_custom int default 0
);
create table sys_ref_tables (table_name varchar(50), description varchar(255));

-- Which object types an entity holds, and the users' saved definitions.
create table obj_type_constraint (entity_id int, objtype_parent varchar(20), objtype_child varchar(20));
create table sys_definitions (id serial primary key, user_id int, project_id int, version_id int, code_id int, value varchar(255));
