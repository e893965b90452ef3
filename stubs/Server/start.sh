#!/usr/bin/env bash
# Starts the stand-in server for 001_My's outside servers (see Program.vb): MariaDB if it is not running, the
# database lanlenix and its user, then builds and runs the server in the background and waits until it answers.
# Settings (environment): STUB_SERVER_PORT (8099), STUB_SMS_PORT (9201); see Program.vb for the rest.
# files/ holds the update text files it serves; outbox/ gets the mails; server.log the server's output.
set -euo pipefail
cd "$(dirname "$0")"
port=${STUB_SERVER_PORT:-8099}

answers() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }
if answers; then
  echo "stand-in server already answers on 127.0.0.1:$port"; exit 0
fi

if ! mariadb-admin ping >/dev/null 2>&1; then
  service mariadb start >/dev/null 2>&1 || (mysqld_safe >/dev/null 2>&1 &)
  for i in $(seq 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mariadb -uroot <<'SQL'
CREATE DATABASE IF NOT EXISTS lanlenix CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'lanlenix'@'localhost' IDENTIFIED BY 'lanlenix';
CREATE USER IF NOT EXISTS 'lanlenix'@'127.0.0.1' IDENTIFIED BY 'lanlenix';
GRANT ALL ON lanlenix.* TO 'lanlenix'@'localhost';
GRANT ALL ON lanlenix.* TO 'lanlenix'@'127.0.0.1';
SQL

dotnet build Server.vbproj -nologo -v:q >/dev/null
nohup dotnet bin/Debug/net10.0/Server.dll "$port" >server.log 2>&1 &
echo $! >server.pid
for i in $(seq 60); do
  if answers; then
    echo "stand-in server on 127.0.0.1:$port (pid $(cat server.pid))"; exit 0
  fi
  kill -0 "$(cat server.pid)" 2>/dev/null || break
  sleep 1
done
echo "stand-in server did not start:" >&2; cat server.log >&2; exit 1
