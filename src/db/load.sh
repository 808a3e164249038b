#!/usr/bin/env bash
# Creates the role and database mt0904 on the local PostgreSQL server (run as root or postgres)
# and loads the schema and the sample data beside this script. Run again, it starts afresh.
set -euo pipefail
cd "$(dirname "$0")"
as_postgres() { if [ "$(id -un)" = postgres ]; then "$@"; else runuser -u postgres -- "$@"; fi; }
as_postgres psql -q -v ON_ERROR_STOP=1 -d postgres <<'SQL'
DROP DATABASE IF EXISTS mt0904;
DROP ROLE IF EXISTS mt0904;
CREATE ROLE mt0904 LOGIN PASSWORD 'mt0904';
CREATE DATABASE mt0904 OWNER mt0904 ENCODING 'UTF8' TEMPLATE template0;
SQL
PGPASSWORD=mt0904 psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U mt0904 -d mt0904 -f schema.sql -f data.sql
echo "database mt0904 loaded"
