#!/usr/bin/env bash
# Builds the site, creates its database from src/App_Data/schema.sql when it is missing, and serves
# it on 127.0.0.1:$PORT (default 8080) until stopped. The database is $DATA_DIR/app.db (default data/).
set -euo pipefail
cd "$(dirname "$0")"
PORT=${PORT:-8080}
FASTCGI_PORT=$((PORT + 1))
DATA_DIR=$(realpath -m "${DATA_DIR:-data}")
ROOT=$PWD/src
RUN=$(mktemp -d)

dotnet build src/App.vbproj -nologo -v quiet
mkdir -p "$DATA_DIR"
[ -f "$DATA_DIR/app.db" ] || sqlite3 "$DATA_DIR/app.db" < src/App_Data/schema.sql
sed -e "s|@PORT@|$PORT|; s|@FASTCGI_PORT@|$FASTCGI_PORT|; s|@ROOT@|$ROOT|; s|@RUN@|$RUN|" nginx.conf > "$RUN/nginx.conf"

# The connection string names app.db in the server's working directory.
(cd "$DATA_DIR" && exec fastcgi-mono-server4 /applications=/:"$ROOT"/ /socket=tcp:127.0.0.1:$FASTCGI_PORT) &
FASTCGI=$!
nginx -c "$RUN/nginx.conf" -g 'daemon off;' &
NGINX=$!
trap 'kill $NGINX $FASTCGI 2>/dev/null; wait; rm -rf "$RUN"' EXIT
trap 'exit 0' INT TERM
echo "Serving http://127.0.0.1:$PORT/default.aspx"
wait
