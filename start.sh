#!/bin/bash
# Builds the application and serves it on http://127.0.0.1:8080/ until stopped.
# With a command as arguments, runs that command once the application is up, then stops it.
set -e
cd "$(dirname "$0")"
dotnet build 001_part/src/App.vbproj
trap 'kill $(jobs -p) 2>/dev/null' EXIT
fastcgi-mono-server4 --applications=/:"$PWD/001_part/src" --socket=tcp:127.0.0.1:9000 &
nginx -p "$PWD/" -c nginx.conf &
for i in {1..60}; do (echo > /dev/tcp/127.0.0.1/9000) 2>/dev/null && break; sleep 1; done
if [ $# -gt 0 ]; then "$@"; else wait; fi
