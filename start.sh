#!/usr/bin/env bash
# Builds the site and starts it on http://127.0.0.1:8080/: PostgreSQL, fastcgi-mono-server4 and nginx.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
run=$root/.run
mkdir -p "$run"

dotnet build src/App.vbproj -nologo -v q
npm install --prefix src --no-audit --no-fund --silent
ln -sf "$root/stubs/LPLogin.aspx" src/LP/LPLogin.aspx

pg_ctlcluster 15 main start 2>/dev/null || pg_ctlcluster 15 main status >/dev/null
runuser -u postgres -- psql -qtAc "SELECT 1 FROM pg_roles WHERE rolname = 'labportal'" | grep -q 1 ||
    runuser -u postgres -- psql -qc "CREATE ROLE labportal LOGIN PASSWORD 'labportal'"
runuser -u postgres -- psql -qtAc "SELECT 1 FROM pg_database WHERE datname = 'labportal'" | grep -q 1 ||
    runuser -u postgres -- createdb -O labportal labportal
PGPASSWORD=labportal PGOPTIONS=--client-min-messages=warning psql -q -h 127.0.0.1 -U labportal -d labportal -f src/App_Data/LabPortal.sql

[ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
pkill -f 'fastcgi-mono-server4.exe' || true
sleep 1
PATH=$root/stubs:$PATH nohup fastcgi-mono-server4 --applications=/:"$root/src" \
    --socket=tcp:127.0.0.1:9000 --logfile="$run/fastcgi.log" --loglevels=Standard >"$run/fastcgi.out" 2>&1 &
nginx -e "$run/nginx-error.log" -p "$run" -c "$root/nginx.conf"

for _ in $(seq 1 120); do
    curl -sf -o /dev/null http://127.0.0.1:8080/LP/LPLogin.aspx && echo "site at http://127.0.0.1:8080/LP/LPLogin.aspx" && exit 0
    sleep 1
done
echo "the site did not answer; see $run/" >&2
exit 1
