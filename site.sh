#!/usr/bin/env bash
# Builds and runs CalendarAdmin on this machine, all bound to 127.0.0.1:
#   ./site.sh start   PostgreSQL, the SQL Server stand-in (schema loaded into database "calendar"
#                     when it is new), fastcgi-mono-server4 and nginx; prints the address to open
#   ./site.sh stop    stops the stand-in, fastcgi-mono-server4 and nginx
#   ./site.sh test    starts all of it on a fresh database "calendar_test", runs the tests, stops
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
run=${CALENDAR_RUN_DIR:-/tmp/calendaradmin}
web_port=${CALENDAR_WEB_PORT:-8080}
fcgi_port=${CALENDAR_FCGI_PORT:-9000}
export STANDIN_PORT=14330   # the port that src/Web.config names

stop() {
  [ -f "$run/nginx.pid" ] && nginx -c "$run/nginx.conf" -s stop 2>/dev/null || true
  for p in standin fcgi; do
    [ -f "$run/$p.pid" ] && kill "$(cat "$run/$p.pid")" 2>/dev/null || true
    rm -f "$run/$p.pid"
  done
  sleep 1
}

wait_port() {
  for _ in $(seq 1 120); do (echo > "/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0; sleep 0.5; done
  echo "nothing answers on port $1" >&2; return 1
}

start() {
  local db=$1 fresh=$2
  stop
  mkdir -p "$run/tmp"
  dotnet build "$here/src/CalendarAdmin.vbproj" -v q -nologo
  dotnet build "$here/stubs/SqlServerStandIn/SqlServerStandIn.vbproj" -v q -nologo -o "$run/standin"

  pg_ctlcluster 15 main status > /dev/null 2>&1 || { pg_ctlcluster 15 main start; touch "$run/pg-started"; }
  su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname='root'\"" | grep -q 1 \
    || su postgres -c "psql -qc 'CREATE ROLE root SUPERUSER LOGIN'"
  local schema=()
  if [ "$fresh" = yes ]; then su postgres -c "dropdb --if-exists $db"; fi
  if ! su postgres -c "psql -tAc \"SELECT 1 FROM pg_database WHERE datname='$db'\"" | grep -q 1; then
    su postgres -c "createdb -O root $db"
    schema=(--schema "$here/db/CalendarAdmin.sql")
  fi
  STANDIN_PG="Host=/var/run/postgresql;Database=$db" \
    nohup dotnet "$run/standin/SqlServerStandIn.dll" "${schema[@]}" > "$run/standin.log" 2>&1 &
  echo $! > "$run/standin.pid"
  wait_port "$STANDIN_PORT"

  nohup fastcgi-mono-server4 "/applications=/:$here/src" "/socket=tcp:127.0.0.1:$fcgi_port" > "$run/fcgi.log" 2>&1 &
  echo $! > "$run/fcgi.pid"
  cat > "$run/nginx.conf" <<CONF
daemon on;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
  access_log off;
  include /etc/nginx/mime.types;
  client_body_temp_path $run/tmp/body;
  fastcgi_temp_path $run/tmp/fastcgi;
  proxy_temp_path $run/tmp/proxy;
  uwsgi_temp_path $run/tmp/uwsgi;
  scgi_temp_path $run/tmp/scgi;
  client_max_body_size 10m;
  charset utf-8;
  server {
    listen 127.0.0.1:$web_port;
    root $here/src;
    index Login.aspx;
    location / {
      fastcgi_pass 127.0.0.1:$fcgi_port;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
  nginx -c "$run/nginx.conf"
  wait_port "$fcgi_port"
  # the first request compiles the site
  curl -s -o /dev/null "http://127.0.0.1:$web_port/Login.aspx" || true
}

case "${1:-}" in
  start)
    start calendar no
    echo "CalendarAdmin is running: open http://127.0.0.1:$web_port/Login.aspx (user admin, password admin)"
    ;;
  stop) stop ;;
  test)
    start calendar_test yes
    status=0
    CALENDAR_URL="http://127.0.0.1:$web_port/" dotnet test "$here/tests/CalendarAdmin.Tests.vbproj" -nologo || status=$?
    stop
    if [ -f "$run/pg-started" ]; then pg_ctlcluster 15 main stop; rm -f "$run/pg-started"; fi
    exit $status
    ;;
  *) echo "usage: $0 start|stop|test" >&2; exit 2 ;;
esac
