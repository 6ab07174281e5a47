#!/usr/bin/env bash
# Builds and serves the admin site on 127.0.0.1 with Debian's MariaDB, mono-fastcgi-server4 and nginx.
#   ./site.sh start   build, start the three servers and print the page's address
#   ./site.sh stop    stop them
#   ./site.sh test    start, run the tests against the running site, stop
# The database lives in .run/db; it is made from src/App_Data/schema.sql the first time.
set -eu
cd "$(dirname "$0")"
ROOT=$PWD RUN=$PWD/.run
PORT=8080 DB_PORT=3307 FASTCGI_PORT=9000 # the database port is also set in src/web.config
URL="http://127.0.0.1:$PORT/admin/CountryDictionaryview.aspx?DictionaryID=1"

start() {
  dotnet build src/App.vbproj -nologo -v q
  mkdir -p "$RUN"
  local new=
  if [ ! -d "$RUN/db" ]; then
    mariadb-install-db --user=root --datadir="$RUN/db" >"$RUN/db-install.log"
    new=1
  fi
  mariadbd --user=root --datadir="$RUN/db" --socket="$RUN/db.sock" \
    --bind-address=127.0.0.1 --port=$DB_PORT --skip-name-resolve >"$RUN/db.log" 2>&1 &
  for _ in $(seq 60); do mariadb-admin --socket="$RUN/db.sock" ping >/dev/null 2>&1 && break; sleep 1; done
  if [ -n "$new" ]; then
    mariadb --socket="$RUN/db.sock" -e "CREATE DATABASE travel CHARACTER SET utf8mb4;
      CREATE USER travel@'127.0.0.1' IDENTIFIED BY 'travel'; GRANT ALL ON travel.* TO travel@'127.0.0.1';"
    mariadb --socket="$RUN/db.sock" travel <src/App_Data/schema.sql
  fi
  fastcgi-mono-server4 /applications=/:"$ROOT/src" /socket=tcp:127.0.0.1:$FASTCGI_PORT >"$RUN/fastcgi.log" 2>&1 &
  echo $! >"$RUN/fastcgi.pid"
  cat >"$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
  access_log off;
  server {
    listen 127.0.0.1:$PORT;
    root $ROOT/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
    }
  }
}
CONF
  nginx -c "$RUN/nginx.conf" -p "$RUN"
  curl -sf --retry 60 --retry-delay 1 --retry-connrefused "$URL" >/dev/null
  echo "The site runs: $URL"
  echo "Stop it with: ./site.sh stop"
}

stop() {
  [ -f "$RUN/nginx.pid" ] && nginx -c "$RUN/nginx.conf" -p "$RUN" -s stop || true
  if [ -f "$RUN/fastcgi.pid" ]; then
    local pid; pid=$(cat "$RUN/fastcgi.pid"); rm "$RUN/fastcgi.pid"
    kill "$pid" 2>/dev/null && while kill -0 "$pid" 2>/dev/null; do sleep 0.2; done
  fi
  mariadb-admin --socket="$RUN/db.sock" shutdown 2>/dev/null || true
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  test) trap stop EXIT; start; dotnet test tests -nologo ;;
  *) echo "usage: $0 start|stop|test" >&2; exit 2 ;;
esac
