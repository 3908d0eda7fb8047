#!/usr/bin/env bash
# Starts the site on 127.0.0.1 (default port 8080) against the database GALNOREX; "stop" stops it.
set -euo pipefail
cd "$(dirname "$0")"
run=/tmp/galnorex-site
if [ "${1:-}" = stop ]; then exec 001_GALNOREX/site.sh stop $run; fi
pg_lsclusters -h | grep -q online || pg_ctlcluster 15 main start
su postgres -c "cd / && psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'GALNOREX'\"" | grep -q 1 || 001_GALNOREX/db/setup.sh GALNOREX
dotnet build -v q -nologo 001_GALNOREX/src/GALNOREX.vbproj >/dev/null
001_GALNOREX/site.sh stop $run
001_GALNOREX/site.sh start 001_GALNOREX/src "${1:-8080}" $run
