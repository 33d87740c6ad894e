#!/usr/bin/env bash
# bash start.sh: starts MariaDB when it is not running, makes the database, builds, and serves the page
#   through Mono's FastCGI host behind nginx on 127.0.0.1:8080.
# bash start.sh stop: stops what it started.  bash start.sh test: starts, loads the tests' data, runs the tests, stops.
set -e
cd "$(dirname "$0")"
run=$PWD/.run
stop() { [ -f "$run/pids" ] && kill $(cat "$run/pids") 2>/dev/null; rm -f "$run/pids"; }
if [ "$1" = stop ]; then stop; exit 0; fi
stop
mkdir -p "$run"
if ! mysqladmin ping --silent 2>/dev/null; then
    service mariadb start
    cat /run/mysqld/mysqld.pid >> "$run/pids"
fi
mysql -e "CREATE DATABASE IF NOT EXISTS inventory CHARACTER SET utf8mb4; CREATE USER IF NOT EXISTS inventory@localhost IDENTIFIED BY 'inventory';
    GRANT ALL ON inventory.* TO inventory@localhost"
mysql inventory < src/schema.sql
dotnet build src/App.vbproj -nologo -v q
fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 > "$run/fastcgi.log" 2>&1 &
echo $! >> "$run/pids"
nginx -p "$run" -c "$PWD/nginx.conf" 2> "$run/nginx.log" &
echo $! >> "$run/pids"
for i in $(seq 60); do curl -s -o /dev/null http://127.0.0.1:8080/ && break; sleep 1; done
echo "http://127.0.0.1:8080/Inventory/Report/CRReportReceiveTransferWithCost.aspx?DocumentID=1&DocumentShopID=1&InvenID=1&LangID=1&StaffID=2&StaffRoleID=2&UseCompareForm=0&DocumentTypeID=25&TranferDocumentTypeID=3"
if [ "$1" = test ]; then
    trap stop EXIT
    mysql inventory < tests/data.sql
    dotnet test tests
fi
