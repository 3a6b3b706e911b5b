#!/bin/bash
# Starts MariaDB with the Northwind database, the template service stand-in, and NorthWeb under
# fastcgi-mono-server4 behind nginx.
set -e
cd "$(dirname "$0")"
mysqladmin ping >/dev/null 2>&1 || service mariadb start
mysql < NorthWeb/Northwind.sql
dotnet build stubs/TemplateServer -v q -nologo
dotnet build NorthWeb/src -v q -nologo
pkill -f 'TemplateServer.exe|fastcgi-mono-server4|NorthWeb/nginx.conf' && sleep 1
nginx -c "$PWD/NorthWeb/nginx.conf"
cd NorthWeb/src
nohup mono ../../stubs/TemplateServer/bin/Debug/net48/TemplateServer.exe > /tmp/TemplateServer.log 2>&1 &
nohup fastcgi-mono-server4 --applications=/NorthWeb:. --socket=tcp:127.0.0.1:9000 > /tmp/NorthWeb.log 2>&1 &
url=http://localhost:8080/NorthWeb/Products.aspx
for i in $(seq 60); do curl -sf -o /dev/null $url && break; sleep 1; done
echo "NorthWeb: $url"
