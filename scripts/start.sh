#!/usr/bin/env bash
# Builds the application, lays out the site and serves it: MariaDB, fastcgi-mono-server4 and nginx, all on 127.0.0.1,
# with their data, logs and pids under .run/. Prints the URL. Running it again first stops what it started before.
#   scripts/start.sh          build, lay out, (re)start, print the URL
#   scripts/start.sh stop     stop what it started
# Settings (env): AUTOPROV_HTTP_PORT (8080), AUTOPROV_FCGI_PORT (9000), AUTOPROV_SVC_PORT (9310), AUTOPROV_DB_PORT (3306),
#   AUTOPROV_DB_NAME (autoprov), AUTOPROV_DB_USER (autoprov), AUTOPROV_DB_PASSWORD (autoprov), CONFIGURATION (Release).
# When a server already listens on AUTOPROV_DB_PORT it is used as it is (and left running); otherwise a MariaDB of
# its own runs with its data in .run/mariadb/.
set -euo pipefail

ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
RUN="$ROOT/.run"
SITE="$ROOT/.site"
HTTP_PORT="${AUTOPROV_HTTP_PORT:-8080}"
FCGI_PORT="${AUTOPROV_FCGI_PORT:-9000}"
SVC_PORT="${AUTOPROV_SVC_PORT:-9310}"
export AUTOPROV_DB_HOST=127.0.0.1
export AUTOPROV_DB_PORT="${AUTOPROV_DB_PORT:-3306}"
export AUTOPROV_DB_NAME="${AUTOPROV_DB_NAME:-autoprov}"
export AUTOPROV_DB_USER="${AUTOPROV_DB_USER:-autoprov}"
export AUTOPROV_DB_PASSWORD="${AUTOPROV_DB_PASSWORD:-autoprov}"
CONFIGURATION="${CONFIGURATION:-Release}"
export MONO_IOMAP=all

listening() { (exec 3<> "/dev/tcp/127.0.0.1/$1") 2> /dev/null; }

stop_pid() { # $1 = pid file, $2 = word its command line holds
  local f="$1" pid
  [ -f "$f" ] || return 0
  pid="$(cat "$f")"
  if [ -n "$pid" ] && grep -qa "$2" "/proc/$pid/cmdline" 2> /dev/null; then
    kill "$pid" 2> /dev/null || true
    for _ in $(seq 1 40); do kill -0 "$pid" 2> /dev/null || break; sleep 0.25; done
    kill -9 "$pid" 2> /dev/null || true
  fi
  rm -f "$f"
}

stop() {
  stop_pid "$RUN/nginx/nginx.pid" nginx
  stop_pid "$RUN/fastcgi.pid" fastcgi-mono-server4
  stop_pid "$RUN/autoprov-service.pid" AutoprovService.exe
  [ -f "$RUN/mariadb/pid" ] && bash "$ROOT/scripts/mariadb.sh" stop "$RUN/mariadb"
  return 0
}

if [ "${1:-}" = stop ]; then stop; echo "stopped"; exit 0; fi
stop
mkdir -p "$RUN/nginx/tmp" "$RUN/appdata"

echo "building ($CONFIGURATION) ..."
SLOT="${BUILD_SLOT:+.$BUILD_SLOT}"
if ! dotnet build "$ROOT/023_ASP/src/App.vbproj" -c "$CONFIGURATION" -nologo -v:q > "$RUN/build.log" 2>&1; then
  grep -E 'error' "$RUN/build.log" | sort -u | head -40 >&2
  echo "build failed, see $RUN/build.log" >&2
  exit 1
fi
if ! dotnet build "$ROOT/stubs/AutoprovService/AutoprovService.vbproj" -c "$CONFIGURATION" -nologo -v:q >> "$RUN/build.log" 2>&1; then
  echo "service stand-in build failed, see $RUN/build.log" >&2
  exit 1
fi
bash "$ROOT/scripts/layout.sh" "$ROOT/023_ASP/src/bin$SLOT/$CONFIGURATION/net48" "$SITE" "$RUN/appdata"

if listening "$AUTOPROV_DB_PORT"; then
  echo "using the database server already listening on 127.0.0.1:$AUTOPROV_DB_PORT"
  mariadb --no-defaults -h127.0.0.1 -P"$AUTOPROV_DB_PORT" -u"$AUTOPROV_DB_USER" -p"$AUTOPROV_DB_PASSWORD" \
    -e "CREATE DATABASE IF NOT EXISTS \`$AUTOPROV_DB_NAME\`" 2> /dev/null \
    || echo "note: could not create database $AUTOPROV_DB_NAME as $AUTOPROV_DB_USER there" >&2
else
  bash "$ROOT/scripts/mariadb.sh" start "$RUN/mariadb" "$AUTOPROV_DB_PORT" "$AUTOPROV_DB_NAME" "$AUTOPROV_DB_USER" "$AUTOPROV_DB_PASSWORD"
fi

for p in "$FCGI_PORT" "$HTTP_PORT" "$SVC_PORT"; do
  listening "$p" && { echo "port 127.0.0.1:$p is taken; set AUTOPROV_HTTP_PORT / AUTOPROV_FCGI_PORT" >&2; exit 1; }
done

# The stand-in of the autoprovisioning service, on the application's database.
setsid mono "$ROOT/stubs/AutoprovService/bin$SLOT/$CONFIGURATION/net48/AutoprovService.exe" \
  "Provider=MySQL;Data Source=127.0.0.1;Port=$AUTOPROV_DB_PORT;Database=$AUTOPROV_DB_NAME;User Id=$AUTOPROV_DB_USER;Password=$AUTOPROV_DB_PASSWORD" \
  "$SVC_PORT" < /dev/null > "$RUN/autoprov-service.log" 2>&1 &
echo $! > "$RUN/autoprov-service.pid"

setsid fastcgi-mono-server4 /applications=/:"$SITE" /socket=tcp:127.0.0.1:"$FCGI_PORT" \
  /logfile="$RUN/fastcgi.log" /loglevels=Standard < /dev/null > "$RUN/fastcgi.out" 2>&1 &
echo $! > "$RUN/fastcgi.pid"

sed -e "s#@RUN@#$RUN#g" -e "s#@SITE@#$SITE#g" -e "s#@HTTP_PORT@#$HTTP_PORT#g" -e "s#@FCGI_PORT@#$FCGI_PORT#g" \
  "$ROOT/site/nginx.conf" > "$RUN/nginx/nginx.conf"
nginx -q -p "$RUN/nginx" -e "$RUN/nginx/error.log" -c "$RUN/nginx/nginx.conf"

URL="http://127.0.0.1:$HTTP_PORT/editor/builder/login.aspx"
for _ in $(seq 1 120); do
  code="$(curl -s -o /dev/null -w '%{http_code}' "$URL" || true)"
  [ "$code" != 000 ] && [ "$code" != 502 ] && break
  sleep 0.5
done
echo "Autoprovisioning editor: $URL  (stop: scripts/start.sh stop; logs: $RUN/)"
