#!/bin/bash
# Builds the site and serves it until stopped: Mono's FastCGI server runs src/,
# nginx hands it the requests on http://127.0.0.1:8080/
set -e
cd "$(dirname "$0")"
dotnet build src
MONO_IOMAP=all fastcgi-mono-server4 /applications=/:src /socket=tcp:127.0.0.1:9000 &
trap "kill $!" EXIT
nginx -p . -c nginx.conf
