#!/bin/bash
# Serves theatredisplay.aspx on http://127.0.0.1:8080/: installs the missing Debian packages, loads
# db/schema.sql into a fresh database, builds, and starts fastcgi-mono-server4 behind nginx.
set -e
cd "$(dirname "$0")"
packages="postgresql nginx-light mono-fastcgi-server4 mono-mcs libmono-system-web-extensions4.0-cil libjs-jquery curl"
dpkg -s $packages >/dev/null 2>&1 || { apt-get update -q && apt-get install -y -q $packages; }
pkill -f fastcgi-mono-server4 || true
nginx -p "$PWD/" -c deploy/nginx.conf -s stop 2>/dev/null || true
pg_ctlcluster 15 main start 2>/dev/null || true
su postgres -c "psql -q -v ON_ERROR_STOP=1" <<'SQL'
DROP DATABASE IF EXISTS theatre WITH (FORCE);
DROP ROLE IF EXISTS theatre;
CREATE ROLE theatre LOGIN PASSWORD 'theatre';
CREATE DATABASE theatre OWNER theatre;
SQL
PGPASSWORD=theatre psql -q -h 127.0.0.1 -U theatre -d theatre -v ON_ERROR_STOP=1 -f db/schema.sql
dotnet build src/App.vbproj -nologo -v q
nohup fastcgi-mono-server4 --applications=/:"$PWD/src" --socket=tcp:127.0.0.1:9088 >/tmp/theatredisplay-mono.log 2>&1 &
nginx -p "$PWD/" -c deploy/nginx.conf
for i in $(seq 60); do curl -sf -o /dev/null http://127.0.0.1:8080/theatredisplay.aspx && break; sleep 1; done
echo "http://127.0.0.1:8080/theatredisplay.aspx"
