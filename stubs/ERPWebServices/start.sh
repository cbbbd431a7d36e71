#!/usr/bin/env bash
# Starts the stand-in for the ERP server's SOAP services (WS_AlvoLin.asmx, WS_PDV.asmx) and its Pix route
# (API/Pix/...): Mono's ASP.NET FastCGI server (fastcgi-mono-server4) behind nginx, both on 127.0.0.1, as
# 014_JalritorERPDominio/web/start.sh does. Build ERPWebServices.csproj first.
# Usage: start.sh [http-port (8090)] [fastcgi-port (9010)]. Ctrl-C or SIGTERM stops both.
# ERP_DATA_SOURCE=127.0.0.1,<port> works on another SQL Server (stand-in) than the Web.config's 127.0.0.1,1433.
set -euo pipefail
dir="$(cd "$(dirname "$0")" && pwd)"
port="${1:-8090}"
fcgi="${2:-9010}"
tmp="$(mktemp -d)"
mkdir -p "$tmp/logs" "$tmp/app"
chmod 755 "$tmp"

# The application is served from a temporary folder: links to the services and bin/, and a copy of the
# Web.config with the chosen Data Source.
app="$tmp/app"
for f in bin WS_AlvoLin.asmx WS_PDV.asmx; do ln -s "$dir/$f" "$app/$f"; done
sed "s/Data Source=127\.0\.0\.1,1433;/Data Source=${ERP_DATA_SOURCE:-127.0.0.1,1433};/" "$dir/Web.config" > "$app/Web.config"

cat > "$tmp/nginx.conf" <<CONF
worker_processes 1;
daemon off;
pid $tmp/nginx.pid;
error_log $tmp/logs/error.log;
events { worker_connections 64; }
http {
    log_format soap '\$remote_addr [\$time_local] "\$request" \$status \$http_soapaction';
    access_log $tmp/logs/access.log soap;
    client_body_temp_path $tmp/client_body;
    fastcgi_temp_path $tmp/fastcgi;
    proxy_temp_path $tmp/proxy;
    client_max_body_size 100m;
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

MONO_IOMAP=all fastcgi-mono-server4 --applications="/:$app" --socket="tcp:127.0.0.1:$fcgi" --printlog --loglevels=Error,Warning &
pids+=($!)
nginx -p "$tmp" -c "$tmp/nginx.conf" -e "$tmp/logs/error.log" &
pids+=($!)
echo "ERP web services listening on http://127.0.0.1:$port/WS_AlvoLin.asmx and /WS_PDV.asmx"
wait
