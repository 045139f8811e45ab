#!/usr/bin/env bash
# Builds the site and starts it: PostgreSQL with the schema, fastcgi-mono-server4 (stubs/ on its PATH) and nginx.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
port=${PORT:-8080}
run=/tmp/hospital-insurance
mkdir -p "$run"

(cd "$root/src" && npm install --no-audit --no-fund --silent && dotnet build -nologo -v q -clp:ErrorsOnly)

pg_ctlcluster 15 main start 2>/dev/null || true
su postgres -c "psql -qtc \"SELECT 1 FROM pg_roles WHERE rolname = 'hospital'\"" | grep -q 1 ||
  su postgres -c "psql -qc \"CREATE ROLE hospital LOGIN PASSWORD 'hospital'\""
su postgres -c "psql -qtc \"SELECT 1 FROM pg_database WHERE datname = 'hospital'\"" | grep -q 1 ||
  su postgres -c "createdb -O hospital hospital"
PGPASSWORD=hospital PGOPTIONS="--client-min-messages=warning" psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U hospital hospital -f "$root/db/schema.sql"

if [ -f "$run/mono.pid" ] && kill "$(cat "$run/mono.pid")" 2>/dev/null; then
  while kill -0 "$(cat "$run/mono.pid")" 2>/dev/null; do sleep 0.2; done
fi
# This script rebuilds and restarts the site; Mono's own file watcher would also restart the application, dropping its
# sessions mid-request, whenever anything touches the attributes of a file in bin/ or web.config.
MONO_IOMAP=all MONO_MANAGED_WATCHER=disabled PATH="$root/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$root/src" \
  /socket=tcp:127.0.0.1:9000 /printlog=true > "$run/mono.log" 2>&1 &
echo $! > "$run/mono.pid"

sed -e "s|@ROOT@|$root|g" -e "s|@RUN@|$run|g" -e "s|@PORT@|$port|g" "$root/scripts/nginx.conf" > "$run/nginx.conf"
[ -f "$run/nginx.pid" ] && nginx -c "$run/nginx.conf" -s stop 2>/dev/null && sleep 1
nginx -c "$run/nginx.conf"

url="http://127.0.0.1:$port/Insurance/AddHospitalInsurance.aspx"
for i in $(seq 1 60); do curl -fs -o /dev/null "$url" && break; sleep 2; done
echo "$url"
