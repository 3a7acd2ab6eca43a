#!/usr/bin/env bash
# Builds the site (src/) and serves it at http://127.0.0.1:$PORT/TransactionReceipt.aspx:
# Mono's FastCGI server on 127.0.0.1:$FASTCGI_PORT behind nginx. "./start.sh stop" stops both.
set -e
cd "$(dirname "$0")"
PORT=${PORT:-8080}
FASTCGI_PORT=${FASTCGI_PORT:-9080}
RUN=$PWD/.run/$PORT
if [ -f "$RUN/nginx.pid" ]; then
    kill "$(cat "$RUN/nginx.pid")" "$(cat "$RUN/fastcgi.pid")" 2>/dev/null || true
    rm -f "$RUN"/*.pid
fi
[ "$1" = stop ] && exit 0

dotnet build src/App.vbproj -nologo -v:q
mkdir -p "$RUN"
cat > "$RUN/nginx.conf" <<CONF
daemon off;
pid $RUN/nginx.pid;
error_log $RUN/nginx-error.log;
events {}
http {
    access_log off;
    client_body_temp_path $RUN;
    server {
        listen 127.0.0.1:$PORT;
        root $PWD/src;
        location / {
            fastcgi_pass 127.0.0.1:$FASTCGI_PORT;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
        }
    }
}
CONF
setsid fastcgi-mono-server4 /applications=/:"$PWD/src/" /socket=tcp:127.0.0.1:$FASTCGI_PORT > "$RUN/fastcgi.log" 2>&1 < /dev/null &
echo $! > "$RUN/fastcgi.pid"
setsid nginx -c "$RUN/nginx.conf" > "$RUN/nginx.log" 2>&1 < /dev/null &
for i in $(seq 60); do
    curl -s -o /dev/null -f "http://127.0.0.1:$PORT/TransactionReceipt.aspx" && break
    sleep 1
done
echo "http://127.0.0.1:$PORT/TransactionReceipt.aspx"
