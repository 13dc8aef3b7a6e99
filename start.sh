#!/usr/bin/env bash
# Installs what is missing, builds, starts MariaDB and the site, and prints the page's address.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD PORT=8080 RUN=/tmp/dynamic-template-site
missing=""
for p in curl mono-complete mono-fastcgi-server4 nginx mariadb-server; do
    dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
done
if [ -n "$missing" ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi
(cd src && npm install --no-audit --no-fund)
dotnet build src/App.vbproj -nologo -v:q

mysqladmin ping >/dev/null 2>&1 || service mariadb start
mysql -e "CREATE DATABASE IF NOT EXISTS emr; CREATE USER IF NOT EXISTS 'emr'@'127.0.0.1' IDENTIFIED BY 'emr'; GRANT ALL ON emr.* TO 'emr'@'127.0.0.1';"
mysql emr < src/App_Data/schema.sql

mkdir -p "$RUN"
pkill -f fastcgi-mono-server4 || true
[ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true
sleep 1
MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=tcp:127.0.0.1:9000 > "$RUN/fastcgi.log" 2>&1 &
sed "s|@RUN@|$RUN|g; s|@PORT@|$PORT|g; s|@SITE@|$ROOT/src|g" nginx.conf > "$RUN/nginx.conf"
nginx -p "$RUN" -c "$RUN/nginx.conf"

URL="http://127.0.0.1:$PORT/EMR/DynamicTemplateMaster.aspx"
for i in $(seq 60); do
    [ "$(curl -s -o /dev/null -w '%{http_code}' "$URL")" = 200 ] && break
    sleep 2
done
echo "$URL"
