#!/usr/bin/env bash
# Installs what is missing, builds, loads the database and serves src/DutyView.aspx through nginx and fastcgi-mono-server4.
# PORT (default 8080) is nginx's port on 127.0.0.1; FRESH=1 reloads the schema and the sample data from db/.
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)
PORT=${PORT:-8080}
FCGI_PORT=${FCGI_PORT:-9000}
run="$root/.run"
mkdir -p "$run" src/App_Data

missing=""
for p in mono-devel mono-fastcgi-server4 nginx-light postgresql; do
    dpkg -s "$p" >/dev/null 2>&1 || missing="$missing $p"
done
if [ -n "$missing" ]; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $missing
fi

(cd src && npm install --no-audit --no-fund --no-package-lock --loglevel=error)
mkdir -p src/jqueryui/css/cupertino
cp -r src/node_modules/jquery-ui/themes/cupertino/images src/jqueryui/css/cupertino/
cp src/node_modules/jquery-ui/themes/cupertino/jquery-ui.css src/jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css
dotnet build src/App.vbproj -nologo -v q

# database: role hk, database hk (as Web.config names them)
cluster=$(pg_lsclusters -h | head -n 1 | awk '{print $1, $2}')
pg_ctlcluster $cluster start 2>/dev/null || true
psql_admin() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qtA "$@"; }
[ "$(psql_admin -c "SELECT 1 FROM pg_roles WHERE rolname = 'hk'")" = 1 ] || psql_admin -c "CREATE ROLE hk LOGIN PASSWORD 'hk'"
if [ "$(psql_admin -c "SELECT 1 FROM pg_database WHERE datname = 'hk'")" != 1 ]; then
    psql_admin -c "CREATE DATABASE hk OWNER hk"
    FRESH=1
fi
if [ "${FRESH:-0}" = 1 ]; then
    PGPASSWORD=hk psql -h 127.0.0.1 -U hk -d hk -q -v ON_ERROR_STOP=1 -c "SET client_min_messages = warning" -f db/schema.sql -f db/sample.sql
fi

# the sign-in stand-in is served from the same site
ln -sf ../stubs/SignIn.aspx src/SignIn.aspx

# host: stop what an earlier start left, then fastcgi-mono-server4 (with stubs/vbnc on PATH) behind nginx
[ -f "$run/nginx.pid" ] && nginx -c "$run/nginx.conf" -s stop 2>/dev/null || true
pkill -f "fastcgi-mono-server4.*tcp:127.0.0.1:$FCGI_PORT" || true
sleep 1
PATH="$root/stubs:$PATH" nohup fastcgi-mono-server4 /applications=/:"$root/src" /socket=tcp:127.0.0.1:$FCGI_PORT > "$run/fastcgi.log" 2>&1 &
cat > "$run/nginx.conf" <<CONF
pid $run/nginx.pid;
error_log $run/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $run;
    fastcgi_temp_path $run;
    server {
        listen 127.0.0.1:$PORT;
        location / {
            root $root/src;
            fastcgi_pass 127.0.0.1:$FCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_param PATH_INFO "";
        }
    }
}
CONF
nginx -c "$run/nginx.conf"

url="http://127.0.0.1:$PORT/DutyView.aspx?dpSlno=1"
for i in $(seq 1 60); do
    curl -fs -o /dev/null "$url" && break
    sleep 2
done
curl -fs -o /dev/null "$url" || { echo "the page did not start; see $run/fastcgi.log and src/App_Data/error.log"; exit 1; }
echo "Open $url (sign in first at http://127.0.0.1:$PORT/SignIn.aspx)"
