#!/usr/bin/env bash
# Starts the stand-in for the ERP server's SOAP services (WS_AlvoLin.asmx, WS_PDV.asmx) and its Pix route
# (API/Pix/...) through 014_JalritorERPDominio/web/start.sh: Mono's ASP.NET FastCGI server (fastcgi-mono-server4)
# behind nginx, both on 127.0.0.1, serving a temporary folder with links to the services and bin/ and a copy of the
# Web.config with the chosen Data Source. Build ERPWebServices.csproj first.
# Usage: start.sh [http-port (8090)] [fastcgi-port (9010)]. Ctrl-C or SIGTERM stops both.
# ERP_DATA_SOURCE=127.0.0.1,<port> works on another SQL Server (stand-in) than the Web.config's 127.0.0.1,1433.
set -euo pipefail
dir="$(cd "$(dirname "$0")" && pwd)"
port="${1:-8090}"
echo "ERP web services listening on http://127.0.0.1:$port/WS_AlvoLin.asmx and /WS_PDV.asmx"
WEB_DIR="$dir" WEB_FILES="bin WS_AlvoLin.asmx WS_PDV.asmx" WEB_LOG=soap WEB_BODY=100m MONO_IOMAP=all \
    ERP_DATA_SOURCE="${ERP_DATA_SOURCE:-127.0.0.1,1433}" exec "$dir/../../014_JalritorERPDominio/web/start.sh" "$port" "${2:-9010}"
