#!/usr/bin/env bash
# The Item Amendment site on this machine.
#   bash run.sh         starts PostgreSQL, builds, starts the host and prints the address to open
#   bash run.sh stop    stops the host
#   bash run.sh test    starts it all, runs the tests, stops the host
set -e
cd "$(dirname "$0")"
ROOT=$(pwd)

stop() {
    for f in .run/fastcgi.pid .run/nginx.pid; do
        [ -f "$f" ] && kill "$(cat "$f")" 2>/dev/null || true
        rm -f "$f"
    done
}

start() {
    stop
    service postgresql start >/dev/null
    su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname = 'laundry'\"" | grep -q 1 ||
        su postgres -c "psql -qc \"CREATE ROLE laundry LOGIN PASSWORD 'laundry'\""
    su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'laundry'\"" | grep -q 1 ||
        su postgres -c "createdb -O laundry laundry"
    PGPASSWORD=laundry PGOPTIONS=--client-min-messages=warning psql -h 127.0.0.1 -U laundry -d laundry -q -v ON_ERROR_STOP=1 -f src/App_Data/schema.sql
    dotnet build src/App.vbproj -nologo -v quiet -clp:ErrorsOnly
    mkdir -p .run
    fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=tcp:127.0.0.1:9000 > .run/fastcgi.log 2>&1 &
    echo $! > .run/fastcgi.pid
    nginx -p "$ROOT/" -c host/nginx.conf -e .run/nginx-error.log > .run/nginx.log 2>&1 &
    for i in $(seq 60); do
        curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx && break
        sleep 1
    done
    curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx
    echo "Open http://127.0.0.1:8080/ (stop with: bash run.sh stop)"
}

case "${1:-start}" in
    start) start ;;
    stop) stop ;;
    test) trap stop EXIT; start; dotnet test tests/Tests.vbproj ;;
esac
