#!/usr/bin/env bash
# Builds WSEServer, puts the stand-in module into its WSEFolder folder (src/modules) and serves
# the application on http://127.0.0.1:8080/ (fastcgi-mono-server4 behind nginx) until stopped.
set -e
cd "$(dirname "$0")"
dotnet build stubs/dummyWSE
dotnet build src
mkdir -p src/modules
cp stubs/dummyWSE/bin/dummyWSE.dll src/modules/
cat > src/obj/nginx.conf <<CONF
daemon off; pid /tmp/wseserver-nginx.pid; error_log stderr;
events {}
http { access_log off; server { listen 127.0.0.1:8080; root $PWD/src;
	location / { include /etc/nginx/fastcgi.conf; fastcgi_param PATH_INFO ""; fastcgi_pass 127.0.0.1:9000; } } }
CONF
fastcgi-mono-server4 /applications=/:$PWD/src/ /socket=tcp:127.0.0.1:9000 &
trap 'kill $!' EXIT
nginx -c $PWD/src/obj/nginx.conf
