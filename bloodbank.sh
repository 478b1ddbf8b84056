#!/usr/bin/env bash
# Blood Bank - Search: installs what is missing, starts PostgreSQL, builds the page, lays out the
# precompiled web root and serves it through fastcgi-mono-server4 behind nginx.
#   ./bloodbank.sh start   start it all and print the page's URL
#   ./bloodbank.sh test    start it all, then build and run the tests against it
#   ./bloodbank.sh stop    stop the web server (PostgreSQL stays up)
# Settings (environment): PORT (8080), FASTCGI_PORT (9000).
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
PORT=${PORT:-8080}
FASTCGI_PORT=${FASTCGI_PORT:-9000}
RUN=$ROOT/out/run
WWW=$ROOT/out/www
export MONO_IOMAP=all

install_packages() {
  local wanted="mono-devel libmono-system-web4.0-cil libmono-system-web-extensions4.0-cil mono-fastcgi-server4 nginx-light postgresql" missing=""
  for p in $wanted; do dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"; done
  if [ -n "$missing" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq --no-install-recommends $missing >/dev/null
  fi
}

start_database() {
  pg_lsclusters -h | grep -q online || pg_ctlcluster "$(pg_lsclusters -h | awk 'NR==1{print $1}')" main start
  until pg_isready -q -h localhost; do sleep 1; done
  local psql="runuser -u postgres -- psql -q -v ON_ERROR_STOP=1"
  $psql -tc "SELECT 1 FROM pg_roles WHERE rolname = 'bloodbank'" | grep -q 1 \
    || $psql -c "CREATE ROLE bloodbank LOGIN PASSWORD 'bloodbank'"
  $psql -tc "SELECT 1 FROM pg_database WHERE datname = 'bloodbank'" | grep -q 1 \
    || $psql -c "CREATE DATABASE bloodbank OWNER bloodbank"
  PGPASSWORD=bloodbank psql -q -v ON_ERROR_STOP=1 -h localhost -U bloodbank bloodbank -f db/schema.sql
}

build_site() {
  npm install --no-audit --no-fund --silent
  dotnet build src/App.vbproj -c Release -nologo -v q
  rm -rf "$WWW" && mkdir -p "$WWW/js" "$WWW/App_Data"
  cp -r web/. "$WWW/"
  cp src/bin/Release/net48/*.dll "$WWW/bin/"
  cp node_modules/jquery/dist/jquery.min.js stubs/datetimepicker.js "$WWW/js/"
}

stop_site() {
  [ -f "$RUN/nginx.pid" ] && kill "$(cat "$RUN/nginx.pid")" 2>/dev/null || true
  [ -f "$RUN/fastcgi.pid" ] && kill "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
  sleep 1
}

start_site() {
  stop_site
  mkdir -p "$RUN"
  fastcgi-mono-server4 /applications=/:"$WWW" /socket=tcp:127.0.0.1:"$FASTCGI_PORT" >"$RUN/fastcgi.log" 2>&1 &
  echo $! >"$RUN/fastcgi.pid"
  cat >"$RUN/nginx.conf" <<EOF
daemon on;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events { worker_connections 64; }
http {
  access_log off;
  client_body_temp_path $RUN; fastcgi_temp_path $RUN; proxy_temp_path $RUN; uwsgi_temp_path $RUN; scgi_temp_path $RUN;
  server {
    listen 127.0.0.1:$PORT;
    root $WWW;
    location / {
      include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO "";
      fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
      fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
    }
  }
}
EOF
  nginx -c "$RUN/nginx.conf" -p "$RUN"
  # The first request compiles nothing but loads the site; wait until the page answers.
  for _ in $(seq 60); do
    curl -sf -o /dev/null "http://127.0.0.1:$PORT/BloodBank/BloodBankSearch.aspx" && break
    sleep 1
  done
}

case "${1:-start}" in
  start)
    install_packages; start_database; build_site; start_site
    echo "Blood Bank - Search: http://127.0.0.1:$PORT/BloodBank/BloodBankSearch.aspx?SearchBy=Blood%20Bag&SearchValue=BAG1"
    ;;
  test)
    install_packages; start_database; build_site; start_site
    dotnet build tests/Tests.vbproj -c Release -nologo -v q
    BLOODBANK_URL="http://127.0.0.1:$PORT" mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
      tests/bin/Release/net48/Tests.dll -noshadow -parallel none
    ;;
  stop) stop_site ;;
  *) echo "usage: $0 start|test|stop" >&2; exit 2 ;;
esac
