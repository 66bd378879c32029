#!/bin/bash
# unixODBC with the MariaDB ODBC driver (registered as "MariaDB Unicode"), and the databases that
# 006_GarsaVik's connectors read: joomla (Joomla connectors) and yeti (YETI_Connector).
set -euo pipefail
cd "$(dirname "$0")/../.."
export DEBIAN_FRONTEND=noninteractive
apt-get install -y -qq unixodbc odbc-mariadb >/dev/null
mysql -u obrovik -pobrovik -h 127.0.0.1 < 006_GarsaVik/joomla.sql
mysql -u obrovik -pobrovik -h 127.0.0.1 < 006_GarsaVik/yeti.sql
