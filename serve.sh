#!/usr/bin/env bash
# Serves the web services of src/ (built into src/bin/) on 127.0.0.1: fastcgi-mono-server4 behind
# nginx. The port is the first argument, else FENLAREX_PORT, else 8080; the FastCGI server takes the
# next one. Stopping this script (Ctrl-C or SIGTERM) stops both.
set -eu
root=$(cd "$(dirname "$0")" && pwd)
port=${1:-${FENLAREX_PORT:-8080}}
run=$(mktemp -d)
sed -e "s|@RUN@|$run|g; s|@ROOT@|$root|g; s|@PORT@|$port|g; s|@FASTCGI_PORT@|$((port + 1))|g" \
    "$root/nginx.conf" > "$run/nginx.conf"
fastcgi-mono-server4 /applications=/:"$root/src/" /socket=tcp:127.0.0.1:$((port + 1)) &
fastcgi=$!
nginx -e stderr -p "$run" -c "$run/nginx.conf" &
web=$!
trap 'kill $fastcgi $web 2>/dev/null; wait; rm -rf "$run"' EXIT
trap 'exit 0' INT TERM
wait -n
