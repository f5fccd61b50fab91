#!/usr/bin/env bash
# bash run.sh test  : installs what is missing, builds, starts the site in the background and runs the tests
# bash run.sh start : installs what is missing, builds and serves the site until stopped
set -euo pipefail
cd "$(dirname "$0")"
top=$PWD
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
case "${1:-}" in test|start) ;; *) echo "usage: bash run.sh test|start" >&2; exit 2 ;; esac

if ! command -v mono >/dev/null || ! command -v fastcgi-mono-server4 >/dev/null || ! command -v nginx >/dev/null || ! command -v mysqld >/dev/null; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete mono-fastcgi-server4 nginx mariadb-server
fi
service mariadb start
mysql -e "CREATE DATABASE IF NOT EXISTS pos; CREATE USER IF NOT EXISTS 'pos'@'localhost' IDENTIFIED BY 'pos'; GRANT ALL ON pos.* TO 'pos'@'localhost';"
mysql pos < src/App_Data/schema.sql
dotnet build src/App.vbproj
[ "$1" = test ] && dotnet build tests/Tests.vbproj

run=$(mktemp -d)
cat > "$run/nginx.conf" <<CONF
daemon off;
pid $run/nginx.pid;
error_log $run/error.log;
events {}
http {
    access_log off;
    client_body_temp_path $run; fastcgi_temp_path $run; proxy_temp_path $run; uwsgi_temp_path $run; scgi_temp_path $run;
    server {
        listen 127.0.0.1:8080;
        root $top/src;
        location / {
            fastcgi_pass 127.0.0.1:9000;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
(cd src && exec fastcgi-mono-server4 /applications=/:"$top/src" /socket=tcp:127.0.0.1:9000) &
mono_pid=$!
nginx -c "$run/nginx.conf" &
nginx_pid=$!
trap 'kill $nginx_pid $mono_pid 2>/dev/null || true' EXIT
page=http://127.0.0.1:8080/LinkOtherSystemReports/PrepaidReportHistory.aspx
for i in $(seq 60); do curl -sf -o /dev/null "$page" && break; sleep 2; done
echo "serving $page"
if [ "$1" = start ]; then
    wait
else
    dotnet test tests/Tests.vbproj --no-build
fi
