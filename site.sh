#!/usr/bin/env bash
# The Damage Entry site on this machine: PostgreSQL, fastcgi-mono-server4 behind nginx, on 127.0.0.1.
#   bash site.sh serve   starts PostgreSQL, loads the database where it is empty, serves the site and prints its address
#   bash site.sh test    builds, loads a fresh database, starts the site, runs every test and stops the site
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD port=${PORT:-8080} fcgi=${FCGI_PORT:-9000} run=/tmp/damage-site
export PATH="$root/stubs:$PATH" SITE_URL="http://127.0.0.1:$port"

build() {
    (cd src && npm ci --no-audit --no-fund --loglevel=error)
    dotnet build src/App.vbproj -nologo -v q
}

database() { # $1: fresh drops the database first
    pg_lsclusters -h | while read -r ver name _; do pg_ctlcluster "$ver" "$name" start 2>/dev/null || true; done
    sql() { su postgres -c "psql -qAtc \"$1\""; }
    [ -n "$(sql "SELECT 1 FROM pg_roles WHERE rolname = 'damage'")" ] || sql "CREATE ROLE damage LOGIN PASSWORD 'damage'"
    [ "${1:-}" != fresh ] || sql "DROP DATABASE IF EXISTS damage"
    if [ -z "$(sql "SELECT 1 FROM pg_database WHERE datname = 'damage'")" ]; then
        sql "CREATE DATABASE damage OWNER damage"
        PGPASSWORD=damage psql -h 127.0.0.1 -U damage -d damage -qf src/App_Data/Damage.sql
    fi
}

start() {
    mkdir -p "$run"
    cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$port;
        root $root/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$fcgi;
        }
    }
}
CONF
    fastcgi-mono-server4 /applications=/:"$root/src/" /socket=tcp:127.0.0.1:$fcgi > "$run/mono.log" 2>&1 &
    echo $! > "$run/mono.pid"
    nginx -c "$run/nginx.conf"
    for _ in $(seq 120); do
        curl -sf -o /dev/null "$SITE_URL/SignIn.axd" && return 0
        sleep 1
    done
    echo "the site did not answer; see $run/mono.log" >&2
    return 1
}

stop() {
    nginx -c "$run/nginx.conf" -s stop 2>/dev/null || true
    kill "$(cat "$run/mono.pid" 2>/dev/null)" 2>/dev/null || true
}

case "${1:-}" in
serve)
    build
    database
    start
    echo "Damage Entry: $SITE_URL/Indent/DamageMedicine.aspx (bash site.sh stop ends it)"
    ;;
test)
    build
    database fresh
    start
    trap stop EXIT
    dotnet test tests/DamageEntry.Tests -nologo
    ;;
stop) stop ;;
*) echo "usage: bash site.sh serve|test|stop" >&2; exit 2 ;;
esac
