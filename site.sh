#!/usr/bin/env bash
# Runs the blood bank approval page on this machine: PostgreSQL (its own cluster, port 5433), the FastCGI
# Mono server (port 9000, stubs/ first on its PATH) and nginx (http://127.0.0.1:8080).
#   ./site.sh start   builds, starts all three and prints the page's address
#   ./site.sh stop    stops what start started
#   ./site.sh test    start, the tests in tests/, stop
set -euo pipefail
top=$(cd "$(dirname "$0")" && pwd)
run=$top/.run
pgdata=/tmp/bloodbank-pg
pgbin=$(ls -d /usr/lib/postgresql/*/bin | sort -V | tail -1)

start() {
    mkdir -p "$run"
    (cd "$top/src" && npm install --no-audit --no-fund --silent && dotnet build App.vbproj -nologo -v q)
    if [ ! -d "$pgdata" ]; then
        install -d -o postgres "$pgdata"
        runuser -u postgres -- "$pgbin/initdb" -D "$pgdata" -U postgres --auth=trust >/dev/null
    fi
    runuser -u postgres -- "$pgbin/pg_ctl" -D "$pgdata" -l "$pgdata/server.log" -w \
        -o "-p 5433 -k /tmp -c listen_addresses=127.0.0.1" start >/dev/null
    psql -h 127.0.0.1 -p 5433 -U postgres -tAc "SELECT 1 FROM pg_database WHERE datname = 'bloodbank'" | grep -q 1 ||
        psql -h 127.0.0.1 -p 5433 -U postgres -qc "CREATE DATABASE bloodbank"
    PGOPTIONS=--client-min-messages=warning psql -h 127.0.0.1 -p 5433 -U postgres -d bloodbank -q -f "$top/src/schema.sql"
    PATH=$top/stubs:$PATH setsid fastcgi-mono-server4 /applications=/:"$top/src" /socket=tcp:127.0.0.1:9000 \
        >"$run/fastcgi.log" 2>&1 &
    echo $! >"$run/fastcgi.pid"
    for _ in $(seq 100); do (: </dev/tcp/127.0.0.1/9000) 2>/dev/null && break; sleep 0.2; done
    nginx -p "$top" -c host/nginx.conf
    echo "http://127.0.0.1:8080/BloodBank/ApproveRejectScreenedDoctors.aspx"
}

stop() {
    nginx -p "$top" -c host/nginx.conf -s stop 2>/dev/null || true
    [ -f "$run/fastcgi.pid" ] && kill -- -"$(cat "$run/fastcgi.pid")" 2>/dev/null || true
    rm -f "$run/fastcgi.pid"
    runuser -u postgres -- "$pgbin/pg_ctl" -D "$pgdata" -w stop >/dev/null 2>&1 || true
}

case "${1:-}" in
    start) start ;;
    stop) stop ;;
    test)
        trap stop EXIT
        start
        dotnet test "$top/tests/Tests.vbproj" ;;
    *) echo "usage: $0 start|stop|test" >&2; exit 2 ;;
esac
