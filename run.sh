#!/usr/bin/env bash
# bash run.sh start: installs what is missing (Debian's packages; jQuery and jQuery UI with npm), builds,
#                    and starts the site (MariaDB with the schema and sample data, Mono's FastCGI server,
#                    nginx) at http://127.0.0.1:8080
# bash run.sh test:  the same, then runs the tests against it
set -euo pipefail
cd "$(dirname "$0")"
root=$PWD

install() {
    local need="" p
    for p in mono-complete mono-fastcgi-server4 nginx mariadb-server curl; do
        dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
    done
    if [ -n "$need" ]; then
        apt-get update
        DEBIAN_FRONTEND=noninteractive apt-get install -y --no-install-recommends $need
    fi
    npm ci --no-audit --no-fund
}

start() {
    dotnet build src
    service mariadb start
    mysql -e "DROP DATABASE IF EXISTS cas; CREATE DATABASE cas;
              CREATE USER IF NOT EXISTS cas@localhost IDENTIFIED BY 'cas'; GRANT ALL ON cas.* TO cas@localhost;"
    mysql cas < db/schema.sql
    mysql cas < db/sample.sql
    while pkill -f fastcgi-mono-server4; do sleep 1; done
    nginx -p "$root/" -c conf/nginx.conf -s stop 2>/dev/null || true
    MONO_IOMAP=all setsid fastcgi-mono-server4 /applications=/:"$root/src/" /socket=tcp:127.0.0.1:9000 \
        > /tmp/billautomation-fastcgi.log 2>&1 < /dev/null &
    nginx -p "$root/" -c conf/nginx.conf
    local page=http://127.0.0.1:8080/Collection/BillAutomation.aspx
    for _ in $(seq 60); do
        curl -sf -o /dev/null "$page" && break
        sleep 1
    done
    echo "Bill Automation: $page"
    echo "Sign in as the sample user: http://127.0.0.1:8080/SignIn.aspx?UserCode=ADMIN&UserName=Admin&HoCode=H01&OuCode=OU1&CnCode=CN01&ReturnUrl=/Collection/BillAutomation.aspx"
}

install
start
if [ "${1:-}" = test ]; then
    dotnet test tests
fi
