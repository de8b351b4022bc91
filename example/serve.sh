#!/bin/bash
# Serves the example site: Debian's fastcgi-mono-server4 (ASP.NET on Mono) behind nginx on a
# loopback port. Installs nothing (.ci/run installs mono-fastcgi-server4 and nginx-light).
# Usage: example/serve.sh [port]   (default 8085). Runs until stopped (Ctrl-C or SIGTERM).
# The site's bin/ comes from the build: dotnet build example/Example.vbproj
set -e
site="$(cd "$(dirname "$0")" && pwd)"
port="${1:-8085}"
[ -f "$site/bin/Example.dll" ] || { echo "bin/ is empty: run  dotnet build example/Example.vbproj  first" >&2; exit 1; }
mkdir -p "$site/App_Data"
[ -f "$site/App_Data/K2ROMStore.xml" ] || cp "$site/K2ROMStore.seed.xml" "$site/App_Data/K2ROMStore.xml"
run="$(mktemp -d /tmp/k2example.XXXXXX)"
cleanup() {
    [ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null
    [ -n "$mono_pid" ] && kill "$mono_pid" 2>/dev/null
    wait 2>/dev/null
    rm -rf "$run"
}
trap cleanup EXIT
trap 'exit 0' INT TERM
[ "$(id -u)" = 0 ] && user="user root;" || user=""
cat > "$run/nginx.conf" <<CONF
$user
worker_processes 1;
daemon off;
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events { worker_connections 64; }
http {
    access_log off;
    client_body_temp_path $run/body;
    fastcgi_temp_path $run/fastcgi;
    proxy_temp_path $run/proxy;
    uwsgi_temp_path $run/uwsgi;
    scgi_temp_path $run/scgi;
    server {
        listen 127.0.0.1:$port;
        root $site;
        # The smart forms name the document library's service in three spellings; IIS ignores case.
        rewrite "(?i)^/_vti_bin/k2spslist\\.asmx\$" /_vti_bin/K2SpsList.asmx;
        location ~ /(bin|obj|App_Data)/ { deny all; }
        location / {
            index Default.aspx;
            include /etc/nginx/fastcgi_params;
            fastcgi_index Default.aspx;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass unix:$run/fastcgi.sock;
        }
    }
}
CONF
export MONO_IOMAP=all
fastcgi-mono-server4 --applications=/:"$site" --socket=unix:"$run/fastcgi.sock" --logfile="$run/fastcgi.log" --loglevels=Standard > "$run/fastcgi.out" 2>&1 &
mono_pid=$!
for i in $(seq 1 100); do [ -S "$run/fastcgi.sock" ] && break; sleep 0.1; done
[ -S "$run/fastcgi.sock" ] || { echo "fastcgi-mono-server4 did not start:" >&2; cat "$run/fastcgi.out" >&2; exit 1; }
nginx -p "$run" -c "$run/nginx.conf" &
echo "Serving $site at http://127.0.0.1:$port/ (plan page: http://127.0.0.1:$port/Plan.aspx)"
wait
