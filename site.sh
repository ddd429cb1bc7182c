#!/usr/bin/env bash
# bash site.sh start: builds the site, creates the data store from src/App_Data/schema.sql if it is missing and
#   serves src/ at http://127.0.0.1:8080/ (fastcgi-mono-server4 behind nginx).
# bash site.sh stop: stops it.
# bash site.sh test: starts the site on a fresh data store, runs the tests in tests/ and stops the site;
#   the data store that was there is put back afterwards.
cd "$(dirname "$0")" || exit 2
db=src/App_Data/radiology.db

stop() {
    [ -f .run/nginx.pid ] && nginx -p "$PWD/" -c nginx.conf -s stop 2>/dev/null
    [ -f .run/mono.pid ] && kill "$(cat .run/mono.pid)" 2>/dev/null
    rm -f .run/mono.pid .run/nginx.pid
    return 0
}

start() {
    stop
    dotnet build src/App.vbproj -nologo -v q || return 1
    [ -d src/node_modules ] || (cd src && npm ci --no-audit --no-fund) || return 1
    [ -f $db ] || sqlite3 $db < src/App_Data/schema.sql || return 1
    mkdir -p .run
    PATH="$PWD/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$PWD/src" \
        /socket=tcp:127.0.0.1:9000 > .run/mono.log 2>&1 &
    echo $! > .run/mono.pid
    nginx -p "$PWD/" -c nginx.conf || return 1
    for i in $(seq 120); do
        curl -sf -o /dev/null http://127.0.0.1:8080/Login.aspx && echo "site at http://127.0.0.1:8080/" && return 0
        sleep 1
    done
    echo "the site did not answer; see .run/mono.log" >&2
    return 1
}

case "$1" in
    start) start ;;
    stop) stop ;;
    test)
        stop
        [ -f $db ] && mv $db $db.kept
        start && RADIOLOGY_DB="$PWD/$db" dotnet test tests
        rc=$?
        stop
        rm -f $db
        [ -f $db.kept ] && mv $db.kept $db
        exit $rc ;;
    *) echo "usage: bash site.sh start|stop|test" >&2; exit 2 ;;
esac
