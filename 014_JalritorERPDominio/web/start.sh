#!/usr/bin/env bash
# Starts the web host of 014's Web API controllers on this machine: Mono's ASP.NET FastCGI server
# (fastcgi-mono-server4) behind nginx, both on 127.0.0.1. Build Jalritor.ERP.Web.csproj first.
# Usage: start.sh [http-port (8080)] [fastcgi-port (9000)]. Ctrl-C or SIGTERM stops both.
# ERP_DATA_SOURCE=127.0.0.1,<port> runs it on another SQL Server (stand-in) than the Web.config's
# 127.0.0.1,1433: the application is then served from a temporary folder holding a copy of the
# Web.config with that Data Source, beside links to Global.asax and bin/, and a copy of the installation's
# connection file (conn.xml) when the folder has one, with that server.
# stubs/ERPWebServices/start.sh serves its folder through this script, handing in WEB_DIR (the folder served),
# WEB_FILES (the files linked), WEB_LOG (the access log's format: soap adds each request's SOAPAction) and
# WEB_BODY (the largest request body).
set -euo pipefail
web="${WEB_DIR:-$(cd "$(dirname "$0")" && pwd)}"
port="${1:-8080}"
fcgi="${2:-9000}"
tmp="$(mktemp -d)"
mkdir -p "$tmp/logs"
chmod 755 "$tmp"

app="$web"
if [ -n "${ERP_DATA_SOURCE:-}" ]; then
    app="$tmp/app"
    mkdir -p "$app"
    for f in ${WEB_FILES:-bin Global.asax}; do ln -s "$web/$f" "$app/$f"; done
    sed "s/Data Source=127\.0\.0\.1,1433;/Data Source=$ERP_DATA_SOURCE;/" "$web/Web.config" > "$app/Web.config"
    if [ -f "$web/conn.xml" ]; then sed "s|<Server>[^<]*</Server>|<Server>$ERP_DATA_SOURCE</Server>|" "$web/conn.xml" > "$app/conn.xml"; fi
fi

cat > "$tmp/nginx.conf" <<CONF
worker_processes 1;
daemon off;
pid $tmp/nginx.pid;
error_log $tmp/logs/error.log;
events { worker_connections 64; }
http {
    log_format soap '\$remote_addr [\$time_local] "\$request" \$status \$http_soapaction';
    access_log $tmp/logs/access.log ${WEB_LOG:-combined};
    client_body_temp_path $tmp/client_body;
    fastcgi_temp_path $tmp/fastcgi;
    proxy_temp_path $tmp/proxy;
    client_max_body_size ${WEB_BODY:-1m};
    server {
        listen 127.0.0.1:$port;
        root $app;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$fcgi;
        }
    }
}
CONF

pids=()
stop() {
    trap - EXIT INT TERM
    for p in "${pids[@]}"; do kill "$p" 2>/dev/null || true; done
    wait 2>/dev/null || true
    rm -rf "$tmp"
}
trap stop EXIT INT TERM

fastcgi-mono-server4 --applications="/:$app" --socket="tcp:127.0.0.1:$fcgi" --printlog --loglevels=Error,Warning &
pids+=($!)
nginx -p "$tmp" -c "$tmp/nginx.conf" -e "$tmp/logs/error.log" &
pids+=($!)
echo "web host listening on http://127.0.0.1:$port/"
wait
