#!/usr/bin/env bash
# Serves one of the web applications on 127.0.0.1: nginx in front of fastcgi-mono-server4.
#   bash serve.sh preview|app|qpackserv [port]   starts it (and PostgreSQL with the schema), prints its address
#   bash serve.sh stop                            stops every site that it started
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
# Stops the processes whose pid files are given.
stop() {
  for pid in "$@"; do
    [ -f "$pid" ] && kill "$(cat "$pid")" 2>/dev/null || true
    rm -f "$pid"
  done
}
case "${1:-}" in
  preview) site=002_Preview/src; port=${2:-8002} ;;
  app) site=004_part/src; port=${2:-8004} ;;
  qpackserv) site=stubs/QPackServ; port=${2:-8006} ;;
  stop) stop /tmp/qpack-site-*/*.pid; exit 0 ;;
  *) echo "usage: bash serve.sh preview|app|qpackserv [port] | stop" >&2; exit 2 ;;
esac
run=/tmp/qpack-site-$1
mkdir -p "$run"
stop "$run"/*.pid
bash "$root/db/start-db.sh" --sample
[ -n "${QPACK_NO_BUILD:-}" ] || dotnet build "$root/QPack.slnx" -nologo -v q -clp:ErrorsOnly >&2
# The code reads qpack.xml from the parent of the site folder.
cp "$root/qpack.xml" "$root/$site/../qpack.xml"
rm -f "$run/fcgi.sock"
MONO_IOMAP=all setsid fastcgi-mono-server4 --applications=/:"$root/$site" --socket=unix --filename="$run/fcgi.sock" \
  >"$run/fcgi.log" 2>&1 &
echo $! >"$run/fcgi.pid"
cat >"$run/nginx.conf" <<CONF
user root;
worker_processes 1;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_body_temp_path $run/body;
  fastcgi_temp_path $run/fastcgi;
  proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi;
  scgi_temp_path $run/scgi;
  server {
    listen 127.0.0.1:$port;
    root $root/$site;
    location = /tiny/jscripts/tiny_mce/tiny_mce.js { alias $root/stubs/tiny_mce.js; }
    location = /handler.js { alias $root/002_Preview/src/handler.js; }
    location ~ ^/(bin|obj)/ { deny all; }
    location ~ \.(aspx|ashx|asmx)(/|\$) {
      fastcgi_pass unix:$run/fcgi.sock;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
for _ in $(seq 50); do [ -S "$run/fcgi.sock" ] && break; sleep 0.2; done
nginx -c "$run/nginx.conf"
echo "http://127.0.0.1:$port/"
