#!/bin/bash
# Builds and starts the ELink stand-in server (stubs/ELinkServer) on 127.0.0.1:8085, the port the
# tests use, after MariaDB (10-mariadb.sh); waits until it answers.
set -euo pipefail
cd "$(dirname "$0")/../.."
source .ci/stand-in.bash
build_stand_in ELinkServer /tmp/elinkserver
start_stand_in /tmp/elinkserver/ELinkServer.exe 8085 /tmp/elinkserver.log
