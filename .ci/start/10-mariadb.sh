#!/bin/bash
# Installs and starts the local MariaDB on 127.0.0.1:3306 with the user the tests and
# stand-in servers use (obrovik / obrovik).
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
apt-get install -y -qq mariadb-server mariadb-client >/dev/null
if ! mysqladmin ping --silent 2>/dev/null; then
  mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
  (mysqld_safe --bind-address=127.0.0.1 >/dev/null 2>&1 &)
  for i in $(seq 1 60); do mysqladmin ping --silent 2>/dev/null && break; sleep 1; done
fi
mysql -u root <<'SQL'
CREATE USER IF NOT EXISTS 'obrovik'@'localhost' IDENTIFIED BY 'obrovik';
CREATE USER IF NOT EXISTS 'obrovik'@'127.0.0.1' IDENTIFIED BY 'obrovik';
GRANT ALL PRIVILEGES ON *.* TO 'obrovik'@'localhost';
GRANT ALL PRIVILEGES ON *.* TO 'obrovik'@'127.0.0.1';
FLUSH PRIVILEGES;
SQL
