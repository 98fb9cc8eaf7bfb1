#!/bin/sh
# Builds the site and serves it at http://127.0.0.1:8080/Default.aspx
set -e
cd "$(dirname "$0")"
dotnet build src
dotnet run --project stubs &
fastcgi-mono-server4 /applications=/:src /socket=tcp:127.0.0.1:9000 &
exec nginx -p "$PWD" -c nginx.conf
