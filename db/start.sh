#!/usr/bin/env bash
# Starts the MariaDB server that stands in for SQL Server, when it is not running, and loads the
# database: its user, then every db/*.sql in name order. Then starts the SQL Server stand-in
# (stubs/SqlServer, built when missing) on 127.0.0.1:1433 when nothing listens there, for
# RightDataAccess. Safe to run again.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
data="$here/data"
sock="$data/mysqld.sock"
port=3307
client() { mariadb --protocol=socket --socket="$sock" -uroot "$@"; }

if ! client -e 'SELECT 1' >/dev/null 2>&1; then
  if [ ! -d "$data/mysql" ]; then
    mkdir -p "$data"
    mariadb-install-db --user="$(id -un)" --datadir="$data" --auth-root-authentication-method=socket >/dev/null 2>&1
  fi
  mariadbd --no-defaults --user="$(id -un)" --datadir="$data" --socket="$sock" \
    --bind-address=127.0.0.1 --port=$port --pid-file="$data/mysqld.pid" \
    --character-set-server=utf8mb4 --collation-server=utf8mb4_unicode_ci \
    --log-error="$data/mysqld.err" >/dev/null 2>&1 &
  for _ in $(seq 60); do client -e 'SELECT 1' >/dev/null 2>&1 && break; sleep 1; done
  client -e 'SELECT 1' >/dev/null || { cat "$data/mysqld.err" >&2; exit 1; }
fi

client <<'SQL'
CREATE DATABASE IF NOT EXISTS accounting CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci;
CREATE USER IF NOT EXISTS 'accounting'@'127.0.0.1' IDENTIFIED BY 'accounting';
CREATE USER IF NOT EXISTS 'accounting'@'localhost' IDENTIFIED BY 'accounting';
GRANT ALL ON accounting.* TO 'accounting'@'127.0.0.1';
GRANT ALL ON accounting.* TO 'accounting'@'localhost';
SQL
for f in "$here"/*.sql; do
  client accounting < "$f"
done
echo "MariaDB ready on 127.0.0.1:$port, database accounting"

listening() { (exec 3<>/dev/tcp/127.0.0.1/1433) 2>/dev/null; }
if ! listening; then
  stub="$here/../stubs/SqlServer"
  exe="$stub/bin/Debug/net48/SqlServer.exe"
  [ -f "$exe" ] || dotnet build "$stub" --nologo -v q
  nohup mono "$exe" "Server=127.0.0.1;Port=$port" >"$data/sqlserver.log" 2>&1 &
  for _ in $(seq 30); do listening && break; sleep 1; done
  listening || { cat "$data/sqlserver.log" >&2; exit 1; }
fi
echo "SQL Server stand-in ready on 127.0.0.1:1433"
