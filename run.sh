#!/bin/bash
# Builds the site, prepares its PostgreSQL database and serves it with fastcgi-mono-server4 behind nginx
# on 127.0.0.1:$PORT (default 8080). The ids of the started servers are kept in $RUN_DIR.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
RUN_DIR=${RUN_DIR:-/tmp/investigation-reports-$PORT}
mkdir -p "$RUN_DIR"
dotnet build src/App.vbproj -nologo -v q
(cd site && npm ci --no-audit --no-fund --silent)
pg_ctlcluster 15 main status >/dev/null || pg_ctlcluster 15 main start
sql() { su postgres -c "psql -qtAc \"$1\""; }
[ "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'emr'")" = 1 ] || sql "CREATE ROLE emr LOGIN PASSWORD 'emr'"
[ "$(sql "SELECT 1 FROM pg_database WHERE datname = 'emr'")" = 1 ] || sql "CREATE DATABASE emr OWNER emr"
PGPASSWORD=emr PGOPTIONS='--client-min-messages=warning' psql -h 127.0.0.1 -U emr -d emr -qf src/schema.sql
setsid fastcgi-mono-server4 /applications=/:"$PWD/site" /socket=tcp:127.0.0.1:$((PORT + 1)) >"$RUN_DIR/mono.log" 2>&1 &
echo $! >"$RUN_DIR/mono.pid"
sed "s/FASTCGI_PORT/$((PORT + 1))/; s/PORT/$PORT/; s|SITE|$PWD/site|" nginx.conf >"$RUN_DIR/nginx.conf"
nginx -c "$RUN_DIR/nginx.conf" -g "pid $RUN_DIR/nginx.pid; error_log $RUN_DIR/nginx.log;" 2>>"$RUN_DIR/nginx.log"
# The first request waits for Mono to start the application.
for i in $(seq 60); do curl -sf -o /dev/null "http://127.0.0.1:$PORT/Login.aspx" && break || sleep 1; done
echo "http://127.0.0.1:$PORT/EMR/InvestigationReports.aspx?pt_no=P1&DoCode=D1&IpNo=IP1&AdmitDate=$(date +%d/%m/%Y)"
