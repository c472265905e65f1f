#!/usr/bin/env bash
# Builds the site and the whois stand-in, creates the database when it is absent, then runs on
# 127.0.0.1 until Ctrl-C: the whois stand-in (8181), the SMTP server (2525), the Mono FastCGI
# server (9001) and nginx (8180). Stops what it started when it ends.
set -e
cd "$(dirname "$0")"
dotnet build -nologo -v q -clp:ErrorsOnly src/WebApplicationppppppppp.vbproj
dotnet build -nologo -v q -clp:ErrorsOnly stubs/WhoisServer/WhoisServer.vbproj
[ -f src/App_Data/reg.db ] || sqlite3 src/App_Data/reg.db < src/App_Data/schema.sql
trap 'kill $(jobs -p) 2>/dev/null' EXIT
trap exit INT TERM
dotnet stubs/WhoisServer/bin/Debug/net10.0/WhoisServer.dll 8181 stubs/WhoisServer/registry.txt &
/usr/bin/python3 -u -m aiosmtpd -n -l 127.0.0.1:2525 &
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9001 &
nginx -p "$PWD" -c nginx.conf &
echo "The site is at http://127.0.0.1:8180/index.aspx (admin: /admin/index.aspx)"
wait
