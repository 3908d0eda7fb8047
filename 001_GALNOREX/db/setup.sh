#!/usr/bin/env bash
# Creates the role and database that the site's connection string names and loads
# stubs/sqlserver.sql and the schema.  Usage: setup.sh [database] (default GALNOREX); run as root.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
db=${1:-GALNOREX}
cd /  # the user postgres may not enter the folder this was started from
psql_su() { su postgres -c "PGOPTIONS=--client-min-messages=warning psql -v ON_ERROR_STOP=1 -q $*"; }
psql_su "-c \"DO \\\$\\\$ BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'VelroVioSQL') THEN CREATE ROLE \\\"VelroVioSQL\\\" LOGIN PASSWORD 'YOUR_DB_PASSWORD'; END IF; END \\\$\\\$;\""
psql_su "-c 'DROP DATABASE IF EXISTS \"$db\" WITH (FORCE)'"
psql_su "-c 'CREATE DATABASE \"$db\" OWNER \"VelroVioSQL\"'"
cat "$here/../../stubs/sqlserver.sql" "$here/schema.sql" | su postgres -c "PGOPTIONS='--client-min-messages=warning' psql -v ON_ERROR_STOP=1 -q -d \"$db\" -c 'SET ROLE \"VelroVioSQL\"' -f -"
