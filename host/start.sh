#!/usr/bin/env bash
# Starts the site on http://127.0.0.1:PORT/ (default 8080) through fastcgi-mono-server4 behind nginx,
# both bound to loopback. Usage: host/start.sh [PORT] [SITE_DIR]. Ctrl-C or SIGTERM stops both.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
port=${1:-8080}
site=$(cd "${2:-$here/../site}" && pwd)
fcgi=$((port + 1000))
run=$(mktemp -d)
chmod 755 "$run"  # nginx workers (nobody, when started as root) keep large request bodies here
sed -e "s|@PORT@|$port|g" -e "s|@FCGI@|$fcgi|g" -e "s|@SITE@|$site|g" -e "s|@RUN@|$run|g" "$here/nginx.conf.in" > "$run/nginx.conf"
export MONO_IOMAP=all
fastcgi-mono-server4 /applications=/:"$site"/ /socket=tcp:127.0.0.1:$fcgi > "$run/mono.log" 2>&1 &
mono_pid=$!
nginx -c "$run/nginx.conf" -p "$run" -e "$run/error.log" &
nginx_pid=$!
stop() { kill "$nginx_pid" "$mono_pid" 2>/dev/null || true; wait 2>/dev/null || true; rm -rf "$run"; }
trap stop EXIT
trap 'exit 0' INT TERM
echo "serving $site on http://127.0.0.1:$port/"
wait -n "$mono_pid" "$nginx_pid"
