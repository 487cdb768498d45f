#!/usr/bin/env bash
# Builds, tests and starts the programs, each with the stand-ins it needs (see README.md).
#   ./run.sh test   build everything and run all tests
#   ./run.sh app    start the WinForms program
#   ./run.sh web    start the web application at http://127.0.0.1:$WEB_PORT/
set -euo pipefail
cd "$(dirname "$0")"
export MSBUILDDISABLENODEREUSE=1   # a build node kept from an earlier step would run the tests without the display
SQL_PORT=14330          # the port that src/App.config and src/Web.config name
EMPTY_SQL_PORT=14331    # a database with no rows, for the tests
WEB_PORT=${WEB_PORT:-8089}
FASTCGI_PORT=${FASTCGI_PORT:-9089}
work=$(mktemp -d)
pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true; rm -rf "$work"' EXIT

wait_for_port() {
    for _ in $(seq 150); do
        (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null && return 0
        sleep 0.2
    done
    echo "nothing listens on port $1" >&2
    return 1
}

build() {
    for project in stubs/SqlServer/SqlServer.csproj src/App.vbproj src/Web.csproj; do
        dotnet build "$project" -nologo -v quiet
    done
}

sql_server() { # port, scripts
    dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll "$@" &
    pids+=($!)
    wait_for_port "$1"
}

web_server() {
    fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:$FASTCGI_PORT > "$work/fastcgi.log" 2>&1 &
    pids+=($!)
    cat > "$work/nginx.conf" <<CONF
daemon off;
user root;
pid $work/nginx.pid;
error_log $work/nginx.log;
events {}
http {
    access_log off;
    client_body_temp_path $work;
    fastcgi_temp_path $work;
    proxy_temp_path $work;
    uwsgi_temp_path $work;
    scgi_temp_path $work;
    server {
        listen 127.0.0.1:$WEB_PORT;
        root $PWD/src;
        location / {
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
        }
    }
}
CONF
    nginx -c "$work/nginx.conf" &
    pids+=($!)
    wait_for_port "$FASTCGI_PORT"
    wait_for_port "$WEB_PORT"
}

case "${1:-}" in
test)
    build
    sql_server $SQL_PORT src/Schema.sql src/SampleData.sql
    sql_server $EMPTY_SQL_PORT src/Schema.sql
    web_server
    export WEB_URL="http://127.0.0.1:$WEB_PORT/"
    xvfb-run -a dotnet test tests/App.Tests/App.Tests.vbproj -nologo
    dotnet test tests/Web.Tests/Web.Tests.csproj -nologo
    ;;
app)
    build
    sql_server $SQL_PORT src/Schema.sql src/SampleData.sql
    (cd src/bin/Debug/net48 && mono App.exe)
    ;;
web)
    build
    sql_server $SQL_PORT src/Schema.sql src/SampleData.sql
    web_server
    echo "Serving http://127.0.0.1:$WEB_PORT/ (Ctrl+C stops it)"
    wait
    ;;
*)
    sed -n '2,5p' "$0"
    exit 2
    ;;
esac
