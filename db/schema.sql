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
