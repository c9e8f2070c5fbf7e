#!/usr/bin/env bash
# Starts Debian's MariaDB on 127.0.0.1 for the program (installing it where it is missing), loads
# hd_inputs.sql when the input schema is absent, and makes the sign-in user of the README.
# HD_DB_DIR (default /tmp/hd-mariadb) holds the data; HD_DB_PORT (default 3306) is the port.
set -e
here=$(cd "$(dirname "$0")" && pwd)
data=${HD_DB_DIR:-/tmp/hd-mariadb}
port=${HD_DB_PORT:-3306}
sock=$data/mariadbd.sock

if [ ! -x /usr/sbin/mariadbd ]; then
  [ "$(id -u)" = 0 ] || { echo "mariadb-server is missing: install it as root" >&2; exit 1; }
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y mariadb-server
fi

# As root the server runs as the mysql user; otherwise as the caller.
user=$(id -un)
[ "$user" = root ] && user=mysql

if ! mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1; then
  if [ ! -d "$data/mysql" ]; then
    mkdir -p "$data"
    chown "$user" "$data"
    mariadb-install-db --no-defaults --user="$user" --datadir="$data" \
      --auth-root-authentication-method=normal >"$data/install.log" 2>&1
  fi
  setsid /usr/sbin/mariadbd --no-defaults --user="$user" --datadir="$data" --socket="$sock" \
    --port="$port" --bind-address=127.0.0.1 --secure-file-priv="" \
    --pid-file="$data/mariadbd.pid" --log-error="$data/error.log" </dev/null >/dev/null 2>&1 &
  for i in $(seq 60); do
    mariadb-admin --socket="$sock" -uroot ping >/dev/null 2>&1 && break
    sleep 1
  done
fi

db="mariadb --socket=$sock -uroot"
if [ -z "$($db -N -e "SHOW DATABASES LIKE 'hd_inputs'")" ]; then
  $db < "$here/hd_inputs.sql"
fi
for host in localhost 127.0.0.1; do
  $db -e "CREATE USER IF NOT EXISTS 'hduser'@'$host' IDENTIFIED BY 'hdpass';
    GRANT ALL ON hd_inputs.* TO 'hduser'@'$host';
    GRANT ALL ON hd_outputs.* TO 'hduser'@'$host';
    GRANT FILE ON *.* TO 'hduser'@'$host';"
done
echo "MariaDB is up on 127.0.0.1:$port (socket $sock)"
