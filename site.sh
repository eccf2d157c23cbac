#!/usr/bin/env bash
# Builds and serves the casualty discharge summary on http://127.0.0.1:8080 (run as root).
#   bash site.sh start   build, load the database anew, start the site and print the page's URL
#   bash site.sh stop    stop the site
#   bash site.sh test    start, run the tests, stop
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD run=$PWD/.site port=8080

stop() {
    [ -f "$run/nginx.pid" ] && nginx -c "$run/nginx.conf" -s stop 2>/dev/null || true
    [ -f "$run/fastcgi.pid" ] && kill "$(cat "$run/fastcgi.pid")" 2>/dev/null || true
    rm -f "$run"/*.pid
}

start() {
    stop
    dotnet build src -nologo -v q
    mkdir -p "$run"
    # PostgreSQL, with the schema and the sample data loaded anew
    pg_lsclusters -h | grep -q '^15 \+main' || pg_createcluster 15 main
    pg_ctlcluster 15 main start > /dev/null 2>&1 || true
    su postgres -c "psql -q -v ON_ERROR_STOP=1" <<'SQL'
DROP DATABASE IF EXISTS casualty;
DO $$ BEGIN IF NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'emr') THEN CREATE ROLE emr LOGIN PASSWORD 'emr'; END IF; END $$;
CREATE DATABASE casualty OWNER emr;
SQL
    PGPASSWORD=emr psql -q -h 127.0.0.1 -U emr -d casualty -v ON_ERROR_STOP=1 -f db/schema.sql -f db/sample.sql
    # The site on fastcgi-mono-server4, behind nginx
    MONO_IOMAP=all nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:9000 > "$run/fastcgi.log" 2>&1 &
    echo $! > "$run/fastcgi.pid"
    cat > "$run/nginx.conf" <<EOF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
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
            fastcgi_pass 127.0.0.1:9000;
        }
    }
}
EOF
    nginx -c "$run/nginx.conf"
    for _ in $(seq 60); do curl -sf -o /dev/null "http://127.0.0.1:$port/Login.aspx" && break; sleep 1; done
    echo "http://127.0.0.1:$port/Casualty/CADischargeSummaryView.aspx?PT_NO=P1001&VisitNo=CA1&DoCode=D01"
}

case "${1:-}" in
    start) start ;;
    stop) stop ;;
    test) start; trap stop EXIT; dotnet test tests ;;
    *) echo "usage: bash site.sh start|stop|test" >&2; exit 2 ;;
esac
