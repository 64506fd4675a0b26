#!/usr/bin/env bash
# A MariaDB server of the project's own on 127.0.0.1, with its data folder in DIR (start.sh and .ci/run use it).
#   scripts/mariadb.sh start DIR PORT DB_NAME [USER [PASSWORD]]
#       creates DIR/data on first start, starts mariadbd (socket DIR/sock, pid DIR/pid, log DIR/error.log),
#       waits for it, then creates database DB_NAME and user USER/PASSWORD (default autoprov/autoprov) with all
#       privileges (the tests create and drop tables; the user may create other databases)
#   scripts/mariadb.sh stop DIR
set -euo pipefail

cmd="${1:?usage: mariadb.sh start DIR PORT DB_NAME [USER [PASSWORD]] | stop DIR}"
DIR="${2:?DIR missing}"
mkdir -p "$DIR"
DIR="$(cd "$DIR" && pwd)"

running() { [ -f "$DIR/pid" ] && grep -qa mariadbd "/proc/$(cat "$DIR/pid")/cmdline" 2>/dev/null; }

case "$cmd" in
stop)
  if running; then
    pid="$(cat "$DIR/pid")"
    kill "$pid"
    for _ in $(seq 1 60); do kill -0 "$pid" 2>/dev/null || break; sleep 0.5; done
  fi
  rm -f "$DIR/pid"
  ;;
start)
  PORT="${3:?PORT missing}"; DB="${4:?DB_NAME missing}"; USER_="${5:-autoprov}"; PASS="${6:-autoprov}"
  asroot=(); [ "$(id -u)" = 0 ] && asroot=(--user=root)
  if [ ! -d "$DIR/data/mysql" ]; then
    mariadb-install-db --no-defaults "${asroot[@]}" --datadir="$DIR/data" --auth-root-authentication-method=socket \
      --skip-test-db > "$DIR/install.log" 2>&1 || { cat "$DIR/install.log" >&2; exit 1; }
  fi
  if ! running; then
    setsid mariadbd --no-defaults "${asroot[@]}" --datadir="$DIR/data" --bind-address=127.0.0.1 --port="$PORT" \
      --socket="$DIR/sock" --pid-file="$DIR/pid" --log-error="$DIR/error.log" \
      --character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci < /dev/null > /dev/null 2>&1 &
    for _ in $(seq 1 120); do
      mariadb-admin --no-defaults --socket="$DIR/sock" -uroot ping > /dev/null 2>&1 && break
      sleep 0.5
    done
    mariadb-admin --no-defaults --socket="$DIR/sock" -uroot ping > /dev/null 2>&1 \
      || { echo "mariadb.sh: the server did not start, see $DIR/error.log" >&2; tail -20 "$DIR/error.log" >&2; exit 1; }
  fi
  mariadb --no-defaults --socket="$DIR/sock" -uroot <<SQL
CREATE DATABASE IF NOT EXISTS \`$DB\`;
CREATE USER IF NOT EXISTS '$USER_'@'localhost' IDENTIFIED BY '$PASS';
CREATE USER IF NOT EXISTS '$USER_'@'127.0.0.1' IDENTIFIED BY '$PASS';
GRANT ALL PRIVILEGES ON *.* TO '$USER_'@'localhost';
GRANT ALL PRIVILEGES ON *.* TO '$USER_'@'127.0.0.1';
FLUSH PRIVILEGES;
SQL
  ;;
*) echo "mariadb.sh: unknown command $cmd" >&2; exit 2 ;;
esac
