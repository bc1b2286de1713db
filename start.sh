#!/bin/sh
# Builds and starts the site on http://localhost:8080
set -e
dotnet build src
service mariadb start
mysql < db/schema.sql
pkill -f fastcgi-mono-server4 && sleep 2 || true
setsid fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 > /tmp/security-fastcgi.log 2>&1 < /dev/null &
nginx -c "$PWD/nginx.conf" -s reload 2>/dev/null || nginx -c "$PWD/nginx.conf"
for i in $(seq 60); do curl -sf -o /dev/null http://localhost:8080/changepwd.aspx && exit 0; sleep 2; done
exit 1
