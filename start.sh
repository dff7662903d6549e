#!/usr/bin/env bash
# Builds the site and serves it at http://127.0.0.1:8090/: PostgreSQL with the schema loaded,
# fastcgi-mono-server4 on src/ and nginx in front of it. Run as root; safe to run again.
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
missing=""
for p in mono-complete mono-fastcgi-server4 nginx postgresql; do
  dpkg -s $p >/dev/null 2>&1 || missing="$missing $p"
done
if [ -n "$missing" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $missing >/dev/null
fi
npm install --no-audit --no-fund --silent
dotnet build src/App.vbproj -nologo -v q

pg_ctlcluster 15 main start >/dev/null 2>&1 || true
sql() { su postgres -c "psql -qtAc \"$1\""; }
[ "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'ipdiet'")" = 1 ] || sql "CREATE ROLE ipdiet LOGIN PASSWORD 'ipdiet'"
[ "$(sql "SELECT 1 FROM pg_database WHERE datname = 'ipdiet'")" = 1 ] || sql "CREATE DATABASE ipdiet OWNER ipdiet"
PGPASSWORD=ipdiet PGOPTIONS="-c client_min_messages=warning" psql -q -h 127.0.0.1 -U ipdiet ipdiet -f db/schema.sql

mkdir -p "$RUN"
[ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true
pkill -f "fastcgi-mono-server4.*tcp:127.0.0.1:9090" || true
sleep 1
cat > "$RUN/nginx.conf" <<CONF
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/nginx.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $RUN/tmp;
  fastcgi_temp_path $RUN/tmp;
  server {
    listen 127.0.0.1:8090;
    root $ROOT/src;
    location = /jqueryui/js/jquery-1.9.0.js { alias $ROOT/node_modules/jquery/jquery.js; }
    location / {
      fastcgi_pass 127.0.0.1:9090;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
MONO_IOMAP=all setsid fastcgi-mono-server4 --socket=tcp:127.0.0.1:9090 --applications=/:"$ROOT/src" >"$RUN/mono.log" 2>&1 < /dev/null &
setsid nginx -c "$RUN/nginx.conf" >/dev/null 2>&1 < /dev/null &
for i in $(seq 60); do
  curl -fs -o /dev/null http://127.0.0.1:8090/SignIn.aspx && break
  sleep 1
done
echo "Diet pending report site: http://127.0.0.1:8090/"
