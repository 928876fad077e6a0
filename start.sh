#!/usr/bin/env bash
# Starts the built site (src/) on 127.0.0.1: fastcgi-mono-server4 behind nginx.
# Usage: ./start.sh [port]   (default 8080; the FastCGI server takes the port after it)
set -eu
port=${1:-8080}
site=$(cd "$(dirname "$0")/src" && pwd)
[ -f "$site/App_Data/emr.db" ] || sqlite3 "$site/App_Data/emr.db" < "$site/App_Data/schema.sql"
run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $run;
    server {
        listen 127.0.0.1:$port;
        root $site;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
            fastcgi_pass 127.0.0.1:$((port + 1));
        }
    }
}
CONF
fastcgi-mono-server4 /applications=/:"$site"/ /socket=tcp:127.0.0.1:$((port + 1)) > "$run/mono.log" 2>&1 &
mono=$!
nginx -c "$run/nginx.conf" &
web=$!
trap 'kill $mono $web 2>/dev/null; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
echo "http://127.0.0.1:$port/EMR/BilledMedicine.aspx"
wait
