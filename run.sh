#!/bin/bash
# ./run.sh start: serve the page on http://127.0.0.1:8080/ until stopped.
# ./run.sh test: start the site, run the tests against it (some in headless Chromium), stop what it started.
set -e
cd "$(dirname "$0")"
ROOT=$PWD RUN=$PWD/.run PORT=8080 FCGI_PORT=9000

need() { command -v "$1" >/dev/null || PKGS="$PKGS $2"; }

setup() {
    need mono mono-devel; need fastcgi-mono-server4 mono-fastcgi-server4; need nginx nginx-light; need pg_ctlcluster postgresql
    [ "$1" != test ] || need chromedriver "chromium chromium-driver"
    if [ -n "$PKGS" ]; then
        apt-get update -qq
        DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $PKGS >/dev/null
    fi
    dotnet build src/App.vbproj -v q -nologo
    dotnet build stubs/Stubs.vbproj -v q -nologo
    cp stubs/Login.aspx src/
    pg_ctlcluster 15 main status >/dev/null || { pg_ctlcluster 15 main start; PG_STARTED=1; }
    if [ -z "$(su postgres -c "psql -tAc \"SELECT 1 FROM pg_roles WHERE rolname = 'storereq'\"")" ]; then
        su postgres -c "psql -qc \"CREATE ROLE storereq LOGIN PASSWORD 'storereq'\""
        su postgres -c "createdb -O storereq storereq"
    fi
    PGPASSWORD=storereq PGOPTIONS=--client-min-messages=warning psql -q -h 127.0.0.1 -U storereq storereq -f src/schema.sql
    mkdir -p "$RUN"
    cat > "$RUN/nginx.conf" <<CONF
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN/body;
    fastcgi_temp_path $RUN/fastcgi;
    proxy_temp_path $RUN/proxy;
    include /etc/nginx/mime.types;
    server {
        listen 127.0.0.1:$PORT;
        root $ROOT/src;
        location / {
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
    fastcgi-mono-server4 /applications=/:"$ROOT/src/" /socket=tcp:127.0.0.1:$FCGI_PORT > "$RUN/fastcgi.log" 2>&1 &
    FCGI_PID=$!
    nginx -e "$RUN/error.log" -c "$RUN/nginx.conf" &
    NGINX_PID=$!
    trap stop EXIT
    for i in $(seq 60); do curl -s -o /dev/null "http://127.0.0.1:$PORT/Login.aspx" && return; sleep 1; done
    echo "the site did not answer" >&2; exit 1
}

stop() {
    kill $NGINX_PID $FCGI_PID 2>/dev/null || true
    wait 2>/dev/null || true
    [ -z "$PG_STARTED" ] || pg_ctlcluster 15 main stop
}

case "$1" in
    start) setup; echo "Serving http://127.0.0.1:$PORT/StoreRequisition.aspx?Type=ST (Ctrl+C stops)"; wait $NGINX_PID ;;
    test) setup test; dotnet test tests/Tests.vbproj -nologo ;;
    *) echo "usage: $0 start|test" >&2; exit 2 ;;
esac
