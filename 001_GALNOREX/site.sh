#!/usr/bin/env bash
# Serves a copy of the site with nginx + fastcgi-mono-server4 on 127.0.0.1.
# Usage: site.sh start ROOT PORT RUNDIR | site.sh stop RUNDIR
set -euo pipefail
if [ "$1" = stop ]; then
  for p in "$2"/nginx.pid "$2"/fcgi.pid; do [ -f "$p" ] && kill "$(cat "$p")" 2>/dev/null || true; done
  exit 0
fi
root=$(cd "$2" && pwd); port=$3; run=$(mkdir -p "$4" && cd "$4" && pwd)
cat > "$run/nginx.conf" <<CONF
user $(id -un);  # workers read the site's static files wherever the checkout is
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 64; }
http {
  access_log off;
  client_body_temp_path $run/body; fastcgi_temp_path $run/fastcgi; proxy_temp_path $run/proxy;
  uwsgi_temp_path $run/uwsgi; scgi_temp_path $run/scgi;
  server {
    listen 127.0.0.1:$port;
    root $root;
    index wbFrmLogin.aspx;
    location ~ /(bin|obj)/ { deny all; }
    location ~ \.(aspx|asax|ashx|asmx|axd)$ {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass unix:$run/fcgi.sock;
    }
  }
}
CONF
rm -f "$run/fcgi.sock"
MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root" /socket=unix:"$run/fcgi.sock" /printlog=false > "$run/fcgi.log" 2>&1 &
echo $! > "$run/fcgi.pid"
for i in $(seq 1 100); do [ -S "$run/fcgi.sock" ] && break; sleep 0.1; done
chmod 777 "$run/fcgi.sock" 2>/dev/null || true
nginx -c "$run/nginx.conf"
echo "http://127.0.0.1:$port/wbFrmLogin.aspx"
