#!/usr/bin/env bash
# Installs what is missing, builds, starts MariaDB, loads db/, and serves the page through
# fastcgi-mono-server4 behind nginx, all on 127.0.0.1. "./start.sh stop" stops the site.
set -eu
root=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
cd "$root"
port=${PORT:-8086}
fcgi_port=${FASTCGI_PORT:-9086}
mkdir -p logs

stop_site() {
  for pidfile in logs/fastcgi.pid logs/nginx.pid; do
    if [ -f "$pidfile" ]; then kill "$(cat "$pidfile")" 2>/dev/null || true; rm -f "$pidfile"; fi
  done
  sleep 1
}
if [ "${1:-}" = stop ]; then
  stop_site
  service mariadb stop >/dev/null 2>&1 || true
  exit 0
fi

missing=""
command -v mono >/dev/null || missing="$missing mono-complete"
command -v fastcgi-mono-server4 >/dev/null || missing="$missing mono-fastcgi-server4"
command -v nginx >/dev/null || missing="$missing nginx-light"
command -v mariadbd >/dev/null || missing="$missing mariadb-server"
if [ -n "$missing" ]; then
  apt-get update >logs/apt.log 2>&1
  DEBIAN_FRONTEND=noninteractive apt-get install -y $missing >>logs/apt.log 2>&1
fi
[ -f node_modules/jquery/dist/jquery.min.js ] || npm install --no-audit --no-fund >logs/npm.log 2>&1
dotnet build src/App.vbproj -nologo -v q >logs/build.log 2>&1 || { cat logs/build.log >&2; exit 1; }

mysqladmin ping >/dev/null 2>&1 || service mariadb start >logs/mariadb.log 2>&1
mysql -u root <<SQL
CREATE DATABASE IF NOT EXISTS cas;
CREATE USER IF NOT EXISTS 'cas'@'127.0.0.1' IDENTIFIED BY 'cas';
GRANT ALL ON cas.* TO 'cas'@'127.0.0.1';
SQL
mysql -u root cas <db/schema.sql
mysql -u root cas <db/data.sql

stop_site
PATH="$root/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$root" \
  /socket=tcp:127.0.0.1:$fcgi_port >logs/fastcgi.log 2>&1 &
echo $! >logs/fastcgi.pid
cat >logs/nginx.conf <<CONF
pid $root/logs/nginx.pid;
error_log $root/logs/nginx-error.log;
events {}
http {
  access_log $root/logs/nginx-access.log;
  include /etc/nginx/mime.types;
  server {
    listen 127.0.0.1:$port;
    root $root;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$fcgi_port;
    }
  }
}
CONF
nginx -c "$root/logs/nginx.conf"

url="http://127.0.0.1:$port/src/DonorScreening.aspx?searchid=0"
for _ in $(seq 60); do
  curl -s -o /dev/null "$url" && break
  sleep 1
done
echo "$url"
