#!/usr/bin/env bash
# Starts PostgreSQL, creates and loads the database when it is missing, then serves the site on 127.0.0.1:8080.
set -eu
cd "$(dirname "$(readlink -f "$0")")"
here=$PWD
run=/tmp/tvdisplay-run
mkdir -p "$run"

pg_ctlcluster 15 main start >/dev/null 2>&1 || true
until pg_isready -q -h 127.0.0.1; do sleep 1; done
if ! su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname = 'tvdisplay'\"" | grep -q 1; then
    su postgres -c "psql -q -c \"CREATE ROLE tvdisplay LOGIN PASSWORD 'tvdisplay'\" -c 'CREATE DATABASE tvdisplay OWNER tvdisplay'"
    PGPASSWORD=tvdisplay psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U tvdisplay tvdisplay -f db/schema.sql -f db/sample.sql
fi

[ -d src/node_modules ] || (cd src && npm ci --no-audit --no-fund)
dotnet build src/App.vbproj -nologo -v:q

[ -f "$run/fastcgi.pid" ] && kill "$(cat "$run/fastcgi.pid")" 2>/dev/null || true
[ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
sleep 1
MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$here/src/" /socket=tcp:127.0.0.1:9000 > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"
sed -e "s|@ROOT@|$here/src|; s|@RUN@|$run|g; s|@STUBS@|$here/stubs|" conf/nginx.conf > "$run/nginx.conf"
nginx -c "$run/nginx.conf"
until curl -sf -o /dev/null "http://127.0.0.1:8080/TV/TVFullScreen.aspx?Slno=0"; do sleep 1; done
echo "The TV page is served at http://127.0.0.1:8080/TV/TVFullScreen.aspx"
