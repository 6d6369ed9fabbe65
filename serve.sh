#!/usr/bin/env bash
# Serves a site folder (src by default) on http://127.0.0.1:PORT/ (8080 by default) with Debian's
# fastcgi-mono-server4 behind nginx, making its semesterweb.accdb from semesterweb.sql when it is
# missing; stopping this script stops both servers.
set -eu
site=$(realpath "${1:-$(dirname "$0")/src}")
port=${2:-8080}
[ -f "$site/semesterweb.accdb" ] || sqlite3 "$site/semesterweb.accdb" < "$site/semesterweb.sql"
run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
daemon off;
master_process off;
pid $run/nginx.pid;
error_log stderr;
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
            fastcgi_pass unix:$run/fastcgi.socket;
        }
    }
}
CONF
fastcgi-mono-server4 /applications=/:"$site" /socket=unix:"$run/fastcgi.socket" &
nginx -p "$run" -c "$run/nginx.conf" &
trap 'kill $(jobs -p) 2>/dev/null; wait; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
wait
