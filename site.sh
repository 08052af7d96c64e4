#!/usr/bin/env bash
# Starts (or, with "stop", stops) the site: fastcgi-mono-server4 behind nginx, both on 127.0.0.1.
# The web root is src/, built here into src/bin. PORT picks the address's port (8080).
# On first use it installs, as root, the Debian packages the site needs.
set -e
root="$(cd "$(dirname "$0")" && pwd)"
run="$root/.run"
port="${PORT:-8080}"
stop() {
  [ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
  [ -f "$run/mono.pid" ] && kill "$(cat "$run/mono.pid")" 2>/dev/null || true
  rm -f "$run"/*.pid
}
if [ "$1" = stop ]; then stop; exit 0; fi
stop
packages="mono-fastcgi-server4 mono-mcs nginx curl"
if ! dpkg -s $packages > /dev/null 2>&1; then
  apt-get update >&2
  DEBIAN_FRONTEND=noninteractive apt-get install -y $packages >&2
fi
dotnet build "$root/src/App.vbproj" -nologo -v q
mkdir -p "$run"
cat > "$run/nginx.conf" <<CONF
user root;
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
  access_log off;
  client_body_temp_path $run;
  fastcgi_temp_path $run;
  server {
    listen 127.0.0.1:$port;
    root $root/src;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass unix:$run/mono.sock;
    }
  }
}
CONF
rm -f "$run/mono.sock"
nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=unix:"$run/mono.sock" \
  > "$run/mono.log" 2>&1 &
echo $! > "$run/mono.pid"
for _ in $(seq 50); do [ -S "$run/mono.sock" ] && break; sleep 0.2; done
chmod 666 "$run/mono.sock"
nginx -c "$run/nginx.conf"
for _ in $(seq 100); do
  curl -s -o /dev/null "http://127.0.0.1:$port/SG/SGApplication.aspx" && break; sleep 0.5
done
echo "http://127.0.0.1:$port/SG/SGApplication.aspx"
