#!/usr/bin/env bash
# ./run.sh test   installs what is missing, builds, makes the database anew with the test data,
#                 starts the site and runs the tests.
# ./run.sh start  builds and serves the site at http://127.0.0.1:8080/ (PostgreSQL, the FastCGI
#                 server, nginx) until stopped, creating the database only if it is missing.
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD
work=/tmp/cashrpt
mkdir -p $work

install() {
  if ! { command -v mcs && command -v fastcgi-mono-server4 && command -v nginx && command -v pg_ctlcluster; } >/dev/null; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q mono-devel mono-fastcgi-server4 nginx-light postgresql
  fi
  dotnet build src/UICashRptWeb.vbproj -nologo -v q
}

sql() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -q "$@"; }

database() {  # $1 = anew: drop the database first
  pg_ctlcluster "$(pg_lsclusters -h | head -n 1 | cut -d ' ' -f 1)" main start 2>/dev/null || true
  until runuser -u postgres -- pg_isready -q; do sleep 1; done
  [ "$(sql -tAc "SELECT 1 FROM pg_roles WHERE rolname='cash'")" = 1 ] || sql -c "CREATE ROLE cash LOGIN PASSWORD 'cash'"
  if [ "${1:-}" = anew ]; then sql -c "DROP DATABASE IF EXISTS cash"; fi
  if [ "$(sql -tAc "SELECT 1 FROM pg_database WHERE datname='cash'")" != 1 ]; then
    sql -c "CREATE DATABASE cash OWNER cash"
    PGPASSWORD=cash psql -h 127.0.0.1 -U cash -d cash -v ON_ERROR_STOP=1 -q -f stubs/tsql.sql -f db/schema.sql
  fi
}

serve() {
  cat > $work/nginx.conf <<CONF
daemon off; pid $work/nginx.pid; error_log $work/nginx.log;
events {}
http {
  access_log off; client_body_temp_path $work; fastcgi_temp_path $work; proxy_temp_path $work;
  server {
    listen 127.0.0.1:8080; root $root/src;
    location / { fastcgi_pass 127.0.0.1:9000; include /etc/nginx/fastcgi_params;
      fastcgi_param PATH_INFO ""; fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name; }
  }
}
CONF
  PATH="$root/stubs:$PATH" MONO_IOMAP=all fastcgi-mono-server4 /applications=/:$root/src/ /socket=tcp:127.0.0.1:9000 > $work/fastcgi.log 2>&1 &
  nginx -c $work/nginx.conf &
  trap 'kill $(jobs -p) 2>/dev/null' EXIT
  until curl -s -o /dev/null http://127.0.0.1:8080/SignIn.ashx; do sleep 1; done
}

case "${1:-}" in
  start) install; database; serve; echo "Serving http://127.0.0.1:8080/SignIn.ashx"; wait ;;
  test) install; database anew
        PGPASSWORD=cash psql -h 127.0.0.1 -U cash -d cash -v ON_ERROR_STOP=1 -q -f tests/testdata.sql
        serve; dotnet test tests -nologo ;;
  *) echo "usage: $0 start|test"; exit 2 ;;
esac
