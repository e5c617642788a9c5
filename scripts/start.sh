#!/usr/bin/env bash
# Builds the site and starts it on 127.0.0.1: the SQL Server stand-in (stubs/SqlServer) on port
# 14330 with a new database (schema and sample), the Mono FastCGI server and nginx on port 8090.
# Prints the page's URL. scripts/stop.sh stops them.
set -euo pipefail
top=$(cd "$(dirname "$0")/.." && pwd)
run=$top/.run
bash "$top/scripts/stop.sh"
mkdir -p "$run"
dotnet build "$top/src/App.vbproj" -nologo -v q
dotnet build "$top/stubs/SqlServer/SqlServer.vbproj" -nologo -v q
nohup mono "$top/stubs/SqlServer/bin/SqlServer.exe" 14330 "$run/site.db" \
  "$top/src/App_Data/schema.sql" "$top/src/App_Data/sample.sql" > "$run/sqlserver.log" 2>&1 &
echo $! > "$run/sqlserver.pid"
nohup fastcgi-mono-server4 /applications=/:"$top/src/" /socket=tcp:127.0.0.1:9001 > "$run/fastcgi.log" 2>&1 &
echo $! > "$run/fastcgi.pid"
sed "s|@ROOT@|$top/src|; s|@RUN@|$run|g" "$top/scripts/nginx.conf" > "$run/nginx.conf"
nginx -c "$run/nginx.conf"
url=http://127.0.0.1:8090/Admin/ApplicationDetailsadd.aspx
for i in $(seq 120); do
  code=$(curl -s -o /dev/null -w '%{http_code}' "$url" || true)
  [ "$code" = 302 ] && break
  sleep 1
done
[ "$code" = 302 ] || { echo "the site did not start (see $run)"; exit 1; }
echo "$url"
