#!/bin/bash
# bash run.sh start: builds, then starts on loopback the SQL Server stand-in on a fresh database
#   (src/sql/schema.sql and sample.sql), Mono's FastCGI server with the site and nginx before it.
# bash run.sh test: starts all that, runs the tests, stops what it started and exits with their result.
# bash run.sh stop: stops what start started.
set -e
cd "$(dirname "$0")"
mkdir -p .run

stop() {
    for name in nginx fastcgi sqlserver; do
        [ -f .run/$name.pid ] && kill "$(cat .run/$name.pid)" 2>/dev/null || true
    done
    rm -f .run/*.pid
}

start() {
    stop
    dotnet build -nologo -v q
    mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe 1433 .run/security.db src/sql/schema.sql src/sql/sample.sql > .run/sqlserver.log 2>&1 &
    echo $! > .run/sqlserver.pid
    fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 > .run/fastcgi.log 2>&1 &
    echo $! > .run/fastcgi.pid
    nginx -p "$PWD/" -c host/nginx.conf -e .run/nginx.log
    for i in $(seq 120); do
        curl -sf -o /dev/null http://127.0.0.1:8080/signin.aspx && break
        sleep 1
    done
    echo "Started: open http://127.0.0.1:8080/signin.aspx?user=3&list=1 (list) or ...&record=1 (record)"
}

case "$1" in
    start) start ;;
    stop) stop ;;
    test)
        start
        result=0
        dotnet test tests --no-build || result=$?
        stop
        exit $result ;;
    *) echo "usage: bash run.sh start|test|stop"; exit 2 ;;
esac
