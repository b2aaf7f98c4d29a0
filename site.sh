#!/usr/bin/env bash
# Builds, starts, stops and tests the site: ./site.sh start | stop | test
# The site runs on Mono's ASP.NET (fastcgi-mono-server4) behind nginx on 127.0.0.1:80.
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)
run=$root/.run
fcgi_port=9000

install() {
  local missing=""
  for cmd in mono fastcgi-mono-server4 nginx sqlite3; do command -v "$cmd" >/dev/null || missing=1; done
  [ -f /usr/lib/mono/4.5/Mono.Data.Sqlite.dll ] || missing=1
  if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel mono-fastcgi-server4 nginx-light sqlite3 libmono-sqlite4.0-cil >/dev/null
  fi
}

build() {
  dotnet build App.vbproj -nologo -v q
}

database() {
  [ -f App_Data/autoprov.db ] || sqlite3 App_Data/autoprov.db < App_Data/schema.sql
}

start() {
  install
  build
  database
  mkdir -p "$run"
  MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root" /socket=tcp:127.0.0.1:$fcgi_port >"$run/fastcgi.log" 2>&1 &
  echo $! > "$run/fastcgi.pid"
  cat > "$run/nginx.conf" <<CONF
user root;
worker_processes 1;
pid $run/nginx.pid;
error_log $run/nginx_error.log;
events { worker_connections 64; }
http {
  access_log off;
  client_body_temp_path $run/body;
  fastcgi_temp_path $run/fastcgi_temp;
  proxy_temp_path $run/proxy_temp;
  client_max_body_size 50m;
  server {
    listen 127.0.0.1:80;
    root $root;
    location / {
      fastcgi_pass 127.0.0.1:$fcgi_port;
      include /etc/nginx/fastcgi_params;
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_param PATH_INFO \$fastcgi_script_name;
    }
  }
}
CONF
  nginx -c "$run/nginx.conf"
  # The first request compiles Global.asax.
  for _ in $(seq 1 60); do
    curl -sf -o /dev/null http://127.0.0.1/datasource.ashx && break
    sleep 1
  done
  echo "The site runs at http://127.0.0.1/"
}

stop() {
  [ -f "$run/nginx.pid" ] && kill "$(cat "$run/nginx.pid")" 2>/dev/null || true
  [ -f "$run/fastcgi.pid" ] && kill "$(cat "$run/fastcgi.pid")" 2>/dev/null || true
  rm -f "$run/nginx.pid" "$run/fastcgi.pid"
}

test() {
  install
  stop
  rm -f App_Data/autoprov.db
  start
  trap stop EXIT
  dotnet build tests/Tests.vbproj -nologo -v q
  local packages
  packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
  mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Tests.dll
}

"$@"
