#!/bin/bash
# Builds and starts the stand-in for the 002 add-in's server (stubs/SalesGeniusServer) on
# 127.0.0.1:8642 with fresh data in /tmp/salesgenius-data and the test account
# tester@example.com / secret, then waits until it answers.
set -euo pipefail
cd "$(dirname "$0")/../.."
out=/tmp/salesgenius-server
data=/tmp/salesgenius-data
dotnet build stubs/SalesGeniusServer/SalesGeniusServer.csproj -o $out >/dev/null
rm -rf $data
mono $out/SalesGeniusServer.exe adduser $data tester@example.com secret "Test User"
(nohup mono $out/SalesGeniusServer.exe 8642 $data >/tmp/salesgenius-server.log 2>&1 &)
for i in $(seq 1 60); do
  curl -sf "http://127.0.0.1:8642/outlook/v1/entryPoint.php?fn=getSeed" >/dev/null && exit 0
  sleep 1
done
echo "SalesGenius stand-in server did not start" >&2
exit 1
