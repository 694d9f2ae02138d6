#!/usr/bin/env bash
# Starts the page at http://127.0.0.1:8080/PF/EmployeeRights.aspx until stopped: PostgreSQL (with
# its role, database, schema and sample data when they are missing), the build,
# fastcgi-mono-server4 and nginx.
set -euo pipefail
cd "$(dirname "$0")"
as_postgres() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else sudo -u postgres "$@"; fi; }
read -r version cluster status < <(pg_lsclusters -h | awk 'NR == 1 { print $1, $2, $4 }')
[ "$status" = online ] || as_postgres pg_ctlcluster "$version" "$cluster" start
admin() { as_postgres psql -qtA -v ON_ERROR_STOP=1 -c "$1"; }
[ "$(admin "SELECT 1 FROM pg_roles WHERE rolname = 'pfrights'")" = 1 ] || admin "CREATE ROLE pfrights LOGIN PASSWORD 'pfrights'"
[ "$(admin "SELECT 1 FROM pg_database WHERE datname = 'pfrights'")" = 1 ] || admin "CREATE DATABASE pfrights OWNER pfrights"
db() { PGPASSWORD=pfrights psql -h 127.0.0.1 -U pfrights -d pfrights -qtA -v ON_ERROR_STOP=1 "$@"; }
[ "$(db -c "SELECT to_regclass('employee') IS NULL")" = f ] || db -1 -f db/schema.sql -f db/sample.sql

dotnet build src/App.vbproj -nologo -v q
mkdir -p run
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 & mono=$!
nginx -p "$PWD/" -c "$PWD/host/nginx.conf" -e run/error.log & web=$!
trap 'kill $mono $web 2>/dev/null' EXIT
trap 'exit 0' INT TERM
echo "Serving http://127.0.0.1:8080/PF/EmployeeRights.aspx (Ctrl+C stops)"
wait
