#!/usr/bin/env bash
# ./run.sh start | stop | test
#   start: builds the site and the stand-in back end, starts the back end, fastcgi-mono-server4
#          and nginx on 127.0.0.1, and prints the address to open.
#   stop:  stops what start started.
#   test:  start, the tests, stop.
set -eu
cd "$(dirname "$0")"
export MONO_IOMAP=all
SITE=http://127.0.0.1:8090/Default.aspx

start() {
    mkdir -p .run
    dotnet build src/FacturacionWeb.vbproj -nologo -v q
    dotnet build stubs/Backend/Backend.vbproj -nologo -v q -o .run/backend
    cp stubs/z7za.exe src/bin/z7za.exe
    mono .run/backend/Backend.exe src/Sierra/Url.txt stubs/Backend/datos.json > .run/backend.log 2>&1 &
    echo $! > .run/backend.pid
    fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:8092 > .run/fastcgi.log 2>&1 &
    echo $! > .run/fastcgi.pid
    nginx -p "$PWD/" -c conf/nginx.conf > .run/nginx.log 2>&1 &
    echo $! > .run/nginx-main.pid
    for _ in $(seq 120); do
        curl -sf -o /dev/null "$SITE" && { echo "Sitio en $SITE"; return 0; }
        sleep 1
    done
    echo "El sitio no respondió; vea .run/*.log" >&2
    return 1
}

stop() {
    for archivo in .run/backend.pid .run/fastcgi.pid .run/nginx-main.pid; do
        [ -f "$archivo" ] && kill "$(cat "$archivo")" 2>/dev/null || true
        rm -f "$archivo"
    done
}

case "${1:-}" in
    start) start ;;
    stop) stop ;;
    test)
        trap stop EXIT
        start
        dotnet test tests/FacturacionWeb.Tests/FacturacionWeb.Tests.vbproj -nologo
        ;;
    *) echo "uso: $0 start|stop|test" >&2; exit 2 ;;
esac
