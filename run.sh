#!/bin/bash
# The Backup Now page on this machine. ./run.sh start: build, then serve it on
# http://127.0.0.1:8080 until stopped. ./run.sh test: the same in the background, then the tests.
set -e
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
SQL_PORT=1433
FASTCGI_PORT=9000
WEB_PORT=8080
# The local account and folder that the seed settings (src/App_Data/seed.sql) name.
BACKUP_USER=backupsvc
BACKUP_PASSWORD=Backup-Svc-2026
BACKUP_DIR=/var/backups/backupnow
export MONO_IOMAP=all

build() {
    mkdir -p "$RUN"
    if [ ! -f src/App_JScript/jquery-3.4.1.min.js ]; then
        npm install --prefix "$RUN" --no-save --no-audit --no-fund jquery@3.4.1 > /dev/null
        cp "$RUN/node_modules/jquery/dist/jquery.min.js" src/App_JScript/jquery-3.4.1.min.js
    fi
    dotnet build src/App.vbproj -nologo -v quiet
    dotnet build stubs/SqlServer/SqlServer.vbproj -nologo -v quiet
    id "$BACKUP_USER" > /dev/null 2>&1 || useradd --no-create-home --shell /usr/sbin/nologin "$BACKUP_USER"
    echo "$BACKUP_USER:$BACKUP_PASSWORD" | chpasswd
    mkdir -p "$BACKUP_DIR"
    chown "$BACKUP_USER" "$BACKUP_DIR"
}

stop() {
    for name in nginx fastcgi sql; do
        [ -f "$RUN/$name.pid" ] && kill "$(cat "$RUN/$name.pid")" 2> /dev/null || true
        rm -f "$RUN/$name.pid"
    done
}

serve() {
    local data=$1
    mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe $SQL_PORT "$data" src/App_Data/schema.sql src/App_Data/seed.sql > "$RUN/sql.log" 2>&1 &
    echo $! > "$RUN/sql.pid"
    LD_LIBRARY_PATH=$ROOT/src/bin fastcgi-mono-server4 /applications=/:$ROOT/src/ /socket=tcp:127.0.0.1:$FASTCGI_PORT > "$RUN/fastcgi.log" 2>&1 &
    echo $! > "$RUN/fastcgi.pid"
    cat > "$RUN/nginx.conf" <<CONF
pid $RUN/nginx.pid;
error_log $RUN/nginx.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$WEB_PORT;
        charset utf-8;
        root $ROOT/src;
        location / {
            fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
    nginx -c "$RUN/nginx.conf"
    for i in $(seq 60); do
        curl -sf -o /dev/null "http://127.0.0.1:$WEB_PORT/logon.aspx?ReturnUrl=/" && return 0
        sleep 1
    done
    echo "the page did not come up; see $RUN/*.log" >&2
    return 1
}

case "$1" in
    start)
        build
        trap stop EXIT
        serve "$RUN/data"
        echo "Serving http://127.0.0.1:$WEB_PORT/admin/backups/backupnow.aspx (Ctrl+C stops)"
        wait
        ;;
    test)
        build
        trap stop EXIT
        rm -rf "$RUN/test-data"
        serve "$RUN/test-data"
        dotnet test tests/Tests.vbproj -nologo
        ;;
    *)
        echo "usage: $0 start|test" >&2
        exit 2
        ;;
esac
