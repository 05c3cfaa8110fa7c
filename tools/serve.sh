#!/bin/bash
# Serves a built copy of the site at http://127.0.0.1:PORT/CalneLio/ with mono's FastCGI server behind nginx.
# Usage: tools/serve.sh [SITE_FOLDER] [PORT]   (defaults: src 8080). Runs until stopped.
set -e
tools=$(cd "$(dirname "$0")" && pwd)
site=$(cd "${1:-$tools/../src}" && pwd)
port=${2:-8080}
run=$(mktemp -d)
trap 'kill $(jobs -p) 2>/dev/null; rm -rf "$run"' EXIT
cat > "$run/nginx.conf" <<CONF
worker_processes 1;
error_log $run/error.log;
pid $run/nginx.pid;
events { worker_connections 64; }
http {
  access_log off;
  client_max_body_size 10m;
  server {
    listen 127.0.0.1:$port;
    location /CalneLio/ {
      rewrite ^(.*/)\$ \$1default.aspx;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME $site\$fastcgi_script_name;
      fastcgi_pass unix:$run/mono.sock;
    }
  }
}
CONF
export MONO_IOMAP=all PATH="$tools:$PATH"
fastcgi-mono-server4 /applications=/CalneLio:"$site" /socket=unix /filename="$run/mono.sock" /loglevels=Error &
for i in $(seq 100); do [ -S "$run/mono.sock" ] && break; sleep 0.2; done
chmod 777 "$run" "$run/mono.sock"
nginx -c "$run/nginx.conf" -p "$run" -g 'daemon off;' &
wait -n
