#!/usr/bin/env bash
# ./site.sh start: builds and starts the site on 127.0.0.1 (MariaDB, fastcgi-mono-server4, nginx)
# and prints its URL. ./site.sh test: starts it, runs the tests against it and stops it. ./site.sh stop.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
run=$root/.run
port=${PORT:-8080}
export PATH=$root/stubs:$PATH MONO_IOMAP=all

start() {
  mkdir -p "$run/tmp"
  dotnet build "$root/src" -nologo -v q
  [ -d "$run/db" ] || mariadb-install-db --user=root --datadir="$run/db" >"$run/db.log"
  mariadbd --user=root --datadir="$run/db" --socket="$run/db.sock" --pid-file="$run/db.pid" --port=3307 \
    --bind-address=127.0.0.1 --old-mode=UTF8_IS_UTF8MB3,NO_NULL_COLLATION_IDS >>"$run/db.log" 2>&1 &
  for _ in $(seq 60); do mariadb -S "$run/db.sock" -e "SELECT 1" >/dev/null 2>&1 && break; sleep 1; done
  mariadb -S "$run/db.sock" -e "CREATE USER IF NOT EXISTS ddl@'127.0.0.1' IDENTIFIED BY 'ddl'; GRANT ALL ON ddlapplication.* TO ddl@'127.0.0.1'"
  fastcgi-mono-server4 /applications=/:"$root/src/" /socket=tcp:127.0.0.1:9001 >"$run/fastcgi.log" 2>&1 &
  echo $! >"$run/fastcgi.pid"
  cat >"$run/nginx.conf" <<EOF
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/tmp; fastcgi_temp_path $run/tmp;
  server {
    listen 127.0.0.1:$port;
    root $root/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:9001;
    }
  }
}
EOF
  nginx -e "$run/nginx.log" -p "$run" -c "$run/nginx.conf"
  for _ in $(seq 120); do curl -sf -o /dev/null "http://127.0.0.1:$port/" && break; sleep 1; done
  echo "http://127.0.0.1:$port/"
}

stop() {
  for p in nginx fastcgi db; do [ -f "$run/$p.pid" ] && kill "$(cat "$run/$p.pid")" 2>/dev/null; rm -f "$run/$p.pid"; done
  return 0
}

case "${1:-}" in
  start) start ;;
  stop) stop ;;
  test) trap stop EXIT; start; SITE_URL="http://127.0.0.1:$port/" dotnet test "$root/tests" ;;
  *) echo "usage: $0 start|test|stop" >&2; exit 2 ;;
esac
