#!/usr/bin/env bash
# Builds and starts the site on 127.0.0.1: the SQL Server stand-in (stubs/), fastcgi-mono-server4
# and nginx. Ctrl-C (or `bash start.sh stop`) ends the three processes it started.
# Settings (environment): SITE_PORT (8080), SQL_PORT (14330), FCGI_PORT (9000), RUN_DIR (./run),
# NO_BUILD=1 to skip the build, NEW_DB=1 to start from a new database.
set -u
top=$(cd "$(dirname "$0")" && pwd)
SITE_PORT=${SITE_PORT:-8080}; SQL_PORT=${SQL_PORT:-14330}; FCGI_PORT=${FCGI_PORT:-9000}
RUN_DIR=$(mkdir -p "${RUN_DIR:-$top/run}" && cd "${RUN_DIR:-$top/run}" && pwd)
pids="$RUN_DIR/pids"

stop() {
  [ -f "$pids" ] && for p in $(cat "$pids"); do kill "$p" 2>/dev/null; done
  rm -f "$pids"
}
if [ "${1:-}" = stop ]; then stop; exit 0; fi

if [ "${NO_BUILD:-}" != 1 ]; then
  dotnet build "$top/src/App.vbproj" -nologo -v q || exit 1
  dotnet build "$top/stubs/SqlServerStandIn.vbproj" -nologo -v q || exit 1
fi

# The served web root: the site's files, and this run's settings and upload folder
site="$RUN_DIR/site"
mkdir -p "$site/Admin/upload" "$RUN_DIR/tmp"
ln -sfn "$top/bin" "$site/bin"
for f in "$top"/Admin/*; do ln -sfn "$f" "$site/Admin/$(basename "$f")"; done
sed "s/127\.0\.0\.1,[0-9]*/127.0.0.1,$SQL_PORT/" "$top/web.config" > "$site/web.config"
cat > "$RUN_DIR/nginx.conf" <<EOF
worker_processes 1;
daemon off;
pid $RUN_DIR/nginx.pid;
error_log $RUN_DIR/nginx-error.log;
events { worker_connections 64; }
http {
  include /etc/nginx/mime.types;
  access_log off;
  client_max_body_size 10m;
  client_body_temp_path $RUN_DIR/tmp/body;
  fastcgi_temp_path $RUN_DIR/tmp/fastcgi;
  proxy_temp_path $RUN_DIR/tmp/proxy;
  uwsgi_temp_path $RUN_DIR/tmp/uwsgi;
  scgi_temp_path $RUN_DIR/tmp/scgi;
  server {
    listen 127.0.0.1:$SITE_PORT;
    root $site;
    location = / { return 302 /Admin/login.aspx; }
    location ~ \.aspx\$ {
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO "";
      fastcgi_pass 127.0.0.1:$FCGI_PORT;
    }
  }
}
EOF

stop
trap 'stop; exit 0' INT TERM
new=""; [ "${NEW_DB:-}" = 1 ] && new="--create"
mono "$top/stubs/bin/SqlServerStandIn.exe" "$SQL_PORT" "$RUN_DIR/travel.db" $new > "$RUN_DIR/sql.log" 2>&1 &
echo $! >> "$pids"
fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:$FCGI_PORT > "$RUN_DIR/fastcgi.log" 2>&1 &
echo $! >> "$pids"
nginx -c "$RUN_DIR/nginx.conf" -p "$RUN_DIR" > "$RUN_DIR/nginx.log" 2>&1 &
echo $! >> "$pids"

echo "Site: http://127.0.0.1:$SITE_PORT/Admin/login.aspx  (administrator: admin / admin)"
echo "Stop: Ctrl-C, or bash start.sh stop"
wait
