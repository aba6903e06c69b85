-- A small product for trying the programs by hand: project 1 (version 1.0) with a tree under
-- object 20, user 7 (carol) whose document shows that tree and filter 31, and users 5 and 6.
insert into project_version (version_id, project_id, ver_major, ver_minor) values (1, 1, 1, 0);
insert into users (id, user_name, user_preview) values (5, 'alice', null), (6, 'bob', null), (7, 'carol',
  '<DocGen><General><CssFileName></CssFileName><docTitle>Shop requirements</docTitle><TOCTitle>Contents</TOCTitle><docType>html</docType></General>'
  '<section id="1"><header>Tree</header><type>node</type><value></value><isNumbered>1</isNumbered><ViewVersion>1</ViewVersion><projectID>1</projectID>'
  '<solutionID>0</solutionID><Preview>True</Preview><gotoitem></gotoitem><level>3</level><sourceID>20</sourceID><ENTITY>0</ENTITY></section>'
  '<section id="2"><header>Requirements</header><type>filter</type><value>Requirements</value><isNumbered>1</isNumbered><ViewVersion>1</ViewVersion>'
  '<projectID>1</projectID><solutionID>0</solutionID><Preview>True</Preview><gotoitem></gotoitem><filterID>31</filterID><itemTypesToPrint>REQ</itemTypesToPrint></section></DocGen>');
insert into obj_type (obj_type, ref_status, ref_category) values ('PROJECT', '', ''), ('PRD', '', ''), ('REQ', 'REF_REQ_STATUS', 'REF_REQ_CAT');
insert into sys_ref_values (table_code, code, description) values ('REF_REQ_STATUS', 'NEW', 'New'), ('REF_REQ_CAT', 'FUNC', 'Functional');
insert into objects (id, project_id, obj_key, obj_type, obj_name, obj_description, obj_status, obj_category, obj_version, obj_order) values
  (1, 1, 'PROJECT-1', 'PROJECT', 'Shop', '', 'NEW', '', 1, 0),
  (20, 1, 'PRD-20', 'PRD', 'Shop site', '', 'NEW', '', 1, 0),
  (21, 1, 'REQ-21', 'REQ', 'Login', '<p>Users sign in with their e-mail.</p>', 'NEW', 'FUNC', 1, 1),
  (22, 1, 'REQ-22', 'REQ', 'Password', '<p>At least ten characters.</p>', 'NEW', 'FUNC', 1, 1),
  (24, 1, 'REQ-24', 'REQ', 'Logout', '<p>One click signs out.</p>', 'NEW', 'FUNC', 1, 2);
insert into objects_ver_view (id, view_version, original_id, parent_original_id, action_type) values
  (1, 1, 1, 1, 'FILL'), (20, 1, 20, 20, 'FILL'), (21, 1, 21, 20, 'FILL'), (22, 1, 22, 21, 'FILL'), (24, 1, 24, 20, 'FILL');
insert into filters (id, project_id, filter_name, filter_type, filter_xml) values
  (31, 1, 'Requirements', 0, '<Filter><Field Name="Item Type"><Search ID="1" PID="0">REQ</Search></Field></Filter>');
insert into sys_grid_columns (frm_name, grd_name, grd_column_name, col_caption, col_show, grid_order) values
  ('frmSMSearch', 'grdObjects', 'obj_name', 'Name', 'Y', 1), ('frmSMSearch', 'grdObjects', 'obj_status', 'Status', 'Y', 2);
insert into sys_ol_messages (msg_id, msg_language, msg_caption, msg_const, msg_severe, msg_style, msg_text) values
  (1, 1, 'QPack', 'MSG_DOC_SAVED', 64, 1, 'The document of #0 was saved. Open it now?');
-- What the test form of QpackDocGen asks for: filter 5 and object 3 in version 4 (2.0), entity 1.
insert into project_version (version_id, project_id, ver_major, ver_minor) values (4, 1, 2, 0);
insert into objects (id, project_id, obj_key, obj_type, obj_name, obj_description, obj_status, obj_category, obj_version) values
  (3, 1, 'REQ-3', 'REQ', 'Cart', '<p>Holds the items to buy.</p>', 'NEW', 'FUNC', 4);
insert into objects_ver_view (id, view_version, original_id, parent_original_id, action_type) values
  (1, 4, 1, 1, 'FILL'), (3, 4, 3, 1, 'FILL');
insert into obj_type_constraint values (1, 'PROJECT', 'REQ');
insert into filters (id, project_id, filter_name, filter_type, filter_xml) values (5, 1, 'All items', 0, '<Filter></Filter>');
