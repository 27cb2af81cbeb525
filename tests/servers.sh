#!/bin/bash
# Installs (when missing) and starts the database servers and the X display the tests use, as root on Debian,
# and creates the test databases and users on localhost (see README.md, "Settings").
set -euo pipefail
packages="mono-complete postgresql mariadb-server firebird3.0-server xvfb libsqlite3-0"
missing=$(for p in $packages; do dpkg-query -W -f='${Status}' "$p" 2>/dev/null | grep -q 'ok installed' || echo "$p"; done)
if [ -n "$missing" ]; then
  apt-get update -q
  DEBIAN_FRONTEND=noninteractive apt-get install -y -q $missing
fi
wait_port() { for _ in $(seq 60); do (echo > /dev/tcp/127.0.0.1/$1) 2>/dev/null && return; sleep 1; done; echo "port $1 did not open" >&2; return 1; }

# PostgreSQL: user and database pribenix, password pribenix
pg() { (cd / && runuser -u postgres -- psql -X -q -tA -d postgres "$@"); }
version=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q "^$version main" || pg_createcluster "$version" main
pg_lsclusters -h | grep -q "^$version main .* online" || pg_ctlcluster "$version" main start
wait_port 5432
[ "$(pg -c "SELECT 1 FROM pg_roles WHERE rolname = 'pribenix'")" = 1 ] || pg -c "CREATE ROLE pribenix LOGIN PASSWORD 'pribenix'"
[ "$(pg -c "SELECT 1 FROM pg_database WHERE datname = 'pribenix'")" = 1 ] || pg -c "CREATE DATABASE pribenix OWNER pribenix"

# MariaDB: user and database pribenix, password pribenix, and a second database pribenixDatabase for the same user
pidof mariadbd > /dev/null || /etc/init.d/mariadb start
wait_port 3306
mysql -e "CREATE DATABASE IF NOT EXISTS pribenix; CREATE DATABASE IF NOT EXISTS pribenixDatabase;
  CREATE USER IF NOT EXISTS 'pribenix'@'localhost' IDENTIFIED BY 'pribenix';
  GRANT ALL ON pribenix.* TO 'pribenix'@'localhost'; GRANT ALL ON pribenixDatabase.* TO 'pribenix'@'localhost'"

# Firebird 3: database /var/lib/firebird/3.0/data/pribenix.fdb, user SYSDBA, password masterkey
pidof fbguard > /dev/null || /etc/init.d/firebird3.0 start
wait_port 3050
. /etc/firebird/3.0/SYSDBA.password
database=/var/lib/firebird/3.0/data/pribenix.fdb
[ -f $database ] || echo "CREATE DATABASE 'localhost:$database';" | isql-fb -q -user SYSDBA -password "$ISC_PASSWORD"
if [ "$ISC_PASSWORD" != masterkey ]; then
  echo "ALTER USER SYSDBA PASSWORD 'masterkey';" | isql-fb -q -user SYSDBA -password "$ISC_PASSWORD" "localhost:$database"
  sed -i 's/^ISC_PASSWORD=.*/ISC_PASSWORD="masterkey"/' /etc/firebird/3.0/SYSDBA.password
fi

# X display for the WinForms program, when there is none
if [ -z "${DISPLAY:-}" ] && ! pidof Xvfb > /dev/null; then
  rm -f /tmp/.X11-unix/X99 /tmp/.X99-lock
  Xvfb :99 -screen 0 1280x1024x24 > /dev/null 2>&1 &
  for _ in $(seq 20); do [ -e /tmp/.X11-unix/X99 ] && break; sleep 0.5; done
fi
