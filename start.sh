#!/usr/bin/env bash
# Builds both sites, then serves them on 127.0.0.1 under Mono (FastCGI server behind nginx):
# the samples (001_UltimateMenuVB) at / and the designer (002_MenuDesigner) at /designer/.
# PORT (default 8080) is the port nginx listens on; FCGI_PORT (default PORT+1) the Mono server's.
# Stays in the foreground; Ctrl-C stops both servers.
set -eu
cd "$(dirname "$0")"
root=$PWD
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-$((PORT + 1))}
dotnet build 001_UltimateMenuVB/src/UltimateMenuVB.vbproj -nologo -v q
dotnet build 002_MenuDesigner/src/MenuDesigner.vbproj -nologo -v q
run=$(mktemp -d)
mkdir -p "$run/tmp"
chmod 755 "$run"; chmod 1777 "$run/tmp" # nginx workers buffer large posts there
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
  access_log off;
  client_body_temp_path $run/tmp; fastcgi_temp_path $run/tmp; proxy_temp_path $run/tmp;
  uwsgi_temp_path $run/tmp; scgi_temp_path $run/tmp;
  server {
    listen 127.0.0.1:$PORT;
    root $root/001_UltimateMenuVB/src;
    location / {
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
    }
  }
}
CONF
MONO_IOMAP=all fastcgi-mono-server4 "/applications=/:$root/001_UltimateMenuVB/src,/designer:$root/002_MenuDesigner/src" \
  "/socket=tcp:127.0.0.1:$FCGI_PORT" > "$run/fastcgi.log" 2>&1 &
fcgi=$!
nginx -c "$run/nginx.conf" &
web=$!
trap 'kill $web $fcgi 2>/dev/null; wait; rm -rf "$run"; exit 0' INT TERM
echo "Samples:  http://127.0.0.1:$PORT/Alaska.aspx"
echo "Designer: http://127.0.0.1:$PORT/designer/MenuDesignerPage.aspx"
echo "Ctrl-C stops both servers."
wait
