#!/usr/bin/env bash
# Starts the local PostgreSQL cluster and loads SQL Server's dialect (stubs/sqlserver.sql) and the
# schema (db/schema.sql) into the database that qpack.xml names, as the role it names.
# With --sample it loads db/sample.sql too, a small product to try the programs with.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
param() { sed -n "s/.*Name=\"$1\" Value=\"\([^\"]*\)\".*/\1/p" "$root/qpack.xml" | head -1; }
db=$(param DB); user=$(param User); pass=$(param Pass)
ver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$ver main" || pg_createcluster "$ver" main >/dev/null
pg_ctlcluster "$ver" main start >/dev/null 2>&1 || true
as_pg() { su postgres -c "psql -v ON_ERROR_STOP=1 -q $*"; }
as_pg "-tc \"select 1 from pg_roles where rolname='$user'\"" | grep -q 1 ||
  as_pg "-c \"create role $user login password '$pass'\""
as_pg "-tc \"select 1 from pg_database where datname='$db'\"" | grep -q 1 ||
  as_pg "-c \"create database $db owner $user\""
export PGPASSWORD=$pass PGOPTIONS="-c client_min_messages=warning"
sample=; [ "${1:-}" = --sample ] && sample=$root/db/sample.sql
cat "$root/db/schema.sql" "$root/stubs/sqlserver.sql" $sample |
  psql -v ON_ERROR_STOP=1 -q -h localhost -U "$user" -d "$db" >/dev/null
