#!/bin/bash
# bash run.sh start : builds and serves the site on http://127.0.0.1:8080/ until stopped (Ctrl+C)
# bash run.sh test  : the same start, then the tests; stops what it started, exits non-zero on a failure
set -euo pipefail
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
PORT=8080
FCGI_PORT=9000
STARTED_PG=""
PIDS=()

install() {
    local need=() p
    for p in mono-fastcgi-server4 nginx-light postgresql curl; do
        dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
    done
    if [ ${#need[@]} -gt 0 ]; then apt-get update && apt-get install -y "${need[@]}"; fi
}

pg() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qAt "$@"; }

database() {
    PG_VERSION=$(ls /usr/lib/postgresql | sort -n | tail -1)
    pg_lsclusters -h | grep -q "^$PG_VERSION main" || pg_createcluster "$PG_VERSION" main
    if ! pg_ctlcluster "$PG_VERSION" main status >/dev/null 2>&1; then
        pg_ctlcluster "$PG_VERSION" main start
        STARTED_PG=1
    fi
    [ "$(pg -c "SELECT 1 FROM pg_roles WHERE rolname = 'insurance'")" = 1 ] ||
        pg -c "CREATE ROLE insurance LOGIN PASSWORD 'insurance'"
    if [ "$(pg -c "SELECT 1 FROM pg_database WHERE datname = 'insurance'")" != 1 ]; then
        pg -c "CREATE DATABASE insurance OWNER insurance"
        PGPASSWORD=insurance psql -h 127.0.0.1 -U insurance -d insurance -v ON_ERROR_STOP=1 -q \
            -f src/App_Data/CashCollection.sql
    fi
}

stop() {
    local pid
    for pid in "${PIDS[@]}"; do kill "$pid" 2>/dev/null || true; done
    wait 2>/dev/null || true
    [ -z "$STARTED_PG" ] || pg_ctlcluster "$PG_VERSION" main stop || true
}

site() {
    dotnet build src/App.vbproj -nologo -v q
    cp stubs/SignIn.aspx src/SignIn.aspx
    mkdir -p "$RUN"
    cat > "$RUN/nginx.conf" <<EOF
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN/body;
    fastcgi_temp_path $RUN/fastcgi;
    proxy_temp_path $RUN/proxy;
    uwsgi_temp_path $RUN/uwsgi;
    scgi_temp_path $RUN/scgi;
    server {
        listen 127.0.0.1:$PORT;
        root $ROOT/src;
        location = / { return 302 /SignIn.aspx; }
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
        }
    }
}
EOF
    trap stop EXIT
    MONO_IOMAP=all PATH="$ROOT/stubs:$PATH" fastcgi-mono-server4 /applications=/:"$ROOT/src" \
        /socket=tcp:127.0.0.1:$FCGI_PORT > "$RUN/fastcgi.log" 2>&1 &
    PIDS+=($!)
    nginx -c "$RUN/nginx.conf" &
    PIDS+=($!)
    local i
    for i in $(seq 120); do
        [ "$(curl -s -o /dev/null -w '%{http_code}' "http://127.0.0.1:$PORT/SignIn.aspx")" = 200 ] && return 0
        sleep 1
    done
    echo "the site did not answer; see $RUN/fastcgi.log" >&2
    return 1
}

case "${1:-}" in
    start)
        install; database; site
        echo "Serving http://127.0.0.1:$PORT/; Ctrl+C stops it."
        wait ;;
    test)
        install; database; site
        status=0
        SITE_URL="http://127.0.0.1:$PORT/" SITE_ROOT="$ROOT/src" \
            dotnet test tests/Tests.vbproj -nologo 2>&1 | tee "$RUN/test.log" || status=1
        passed=$(grep -oP 'Passed:\s+\K\d+' "$RUN/test.log" | tail -1 || true)
        failed=$(grep -oP 'Failed:\s+\K\d+' "$RUN/test.log" | tail -1 || true)
        stop; trap - EXIT
        echo "${passed:-0} passed, ${failed:-1} failed"
        exit $status ;;
    *)
        echo "usage: bash run.sh start|test" >&2; exit 2 ;;
esac
