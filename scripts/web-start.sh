#!/bin/bash
# Serves one web app on a loopback port: nginx in front of fastcgi-mono-server4.
# usage: scripts/web-start.sh APP_ROOT PORT      (APP_ROOT holds web.config, the pages and bin/)
# The FastCGI server listens on PORT+1000; logs go to /tmp/garronex-web-PORT/.
set -e
root=$(cd "$1" && pwd); port=${2:-8080}; fport=$((port + 1000))
run=/tmp/garronex-web-$port; mkdir -p "$run"
[ -f "$run/fastcgi.pid" ] && kill "$(cat "$run/fastcgi.pid")" 2>/dev/null || true
[ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
sleep 1
cat > "$run/nginx.conf" <<CONF
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 64; }
http {
  access_log $run/nginx-access.log;
  client_max_body_size 20m;
  server {
    listen 127.0.0.1:$port;
    root $root;
    location / {
      index default.aspx Default.aspx;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$fport;
    }
  }
}
CONF
export MONO_IOMAP=all
nohup fastcgi-mono-server4 --applications=/:"$root" --socket=tcp:127.0.0.1:$fport \
  --logfile="$run/fastcgi.log" --loglevels=Standard > "$run/fastcgi.out" 2>&1 &
echo $! > "$run/fastcgi.pid"
nginx -c "$run/nginx.conf"
for i in $(seq 1 60); do
  code=$(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$port/" || true)
  [ "$code" != "502" ] && [ "$code" != "000" ] && break; sleep 1
done
echo "serving $root on http://127.0.0.1:$port/"
