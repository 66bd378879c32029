#!/bin/bash
# Builds and starts the ELink stand-in server (stubs/ELinkServer) on 127.0.0.1:8085, the port the
# tests use, after MariaDB (10-mariadb.sh); waits until it answers.
set -euo pipefail
cd "$(dirname "$0")/../.."
dotnet build stubs/ELinkServer/ELinkServer.csproj -nologo -v q
# It runs from a copy, so that the solution's build cannot overwrite it while it runs.
rm -rf /tmp/elinkserver && cp -r stubs/ELinkServer/bin/Debug/net48 /tmp/elinkserver
(setsid mono /tmp/elinkserver/ELinkServer.exe 8085 >/tmp/elinkserver.log 2>&1 &)
for i in $(seq 1 60); do
  (exec 3<>/dev/tcp/127.0.0.1/8085) 2>/dev/null && exit 0
  sleep 1
done
cat /tmp/elinkserver.log
exit 1
