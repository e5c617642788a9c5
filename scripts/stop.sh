#!/usr/bin/env bash
# Stops what start.sh started.
run=$(cd "$(dirname "$0")/.." && pwd)/.run
[ -f "$run/nginx.pid" ] && nginx -c "$run/nginx.conf" -s quit 2>/dev/null
for name in fastcgi sqlserver; do
  [ -f "$run/$name.pid" ] && kill "$(cat "$run/$name.pid")" 2>/dev/null
  rm -f "$run/$name.pid"
done
sleep 1
exit 0
