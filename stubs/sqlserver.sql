-- Stand-in for SQL Server's dialect on PostgreSQL: the functions and operators that the given SQL
-- calls and PostgreSQL lacks. Loaded after db/schema.sql.

-- isnull(a, b): b where a is null.
create or replace function isnull(anyelement, anyelement) returns anyelement
  language sql immutable as 'select coalesce($1, $2)';
create or replace function isnull(text, text) returns text
  language sql immutable as 'select coalesce($1, $2)';

-- text + text concatenates, as SQL Server's + does for strings.
drop operator if exists + (text, text);
create operator + (leftarg = text, rightarg = text, function = textcat);

create or replace function getdate() returns timestamp
  language sql stable as 'select localtimestamp';

-- len(s): length without trailing blanks.
create or replace function len(text) returns int
  language sql immutable as 'select length(rtrim($1))';

-- isnumeric(s): 1 where s reads as a number, else 0.
create or replace function isnumeric(text) returns int language sql immutable as
  $$ select case when $1 ~ '^\s*[-+]?([0-9]+\.?[0-9]*|\.[0-9]+)([eE][-+]?[0-9]+)?\s*$' then 1 else 0 end $$;

-- patindex(pattern, s): 1-based start of the first match of a LIKE pattern, or 0.
create or replace function patindex(pattern text, s text) returns int language plpgsql immutable as $$
declare
  head boolean := left(pattern, 1) = '%';
  tail boolean := right(pattern, 1) = '%';
  body text := substr(pattern, case when head then 2 else 1 end,
                      length(pattern) - (case when head then 1 else 0 end) - (case when tail then 1 else 0 end));
  re text := replace(replace(regexp_replace(body, '([.^$*+?(){}|\\])', '\\\1', 'g'), '%', '.*?'), '_', '.');
  m text[];
begin
  if s is null or pattern is null then return null; end if;
  m := regexp_match(s, '^(' || case when head then '.*?' else '' end || ')' || re || case when tail then '' else '$' end);
  if m is null then return 0; end if;
  return length(m[1]) + 1;
end $$;

-- stuff(s, start, n, r): s with n characters from start replaced by r; null for a start outside s.
create or replace function stuff(s text, start int, n int, r text) returns text
  language sql immutable as
  $$ select case when start < 1 or start > length(s) or n < 0 then null
                 else overlay(s placing coalesce(r, '') from start for n) end $$;
