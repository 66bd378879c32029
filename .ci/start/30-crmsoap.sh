#!/bin/bash
# Builds and starts the CRM SOAP stand-in (stubs/CrmSoapServer) on 127.0.0.1:8093 with the user
# admin/admin, from a copy of its build so that later builds leave the running program alone, and
# waits until it answers.
set -euo pipefail
cd "$(dirname "$0")/../.."
dotnet build stubs/CrmSoapServer/CrmSoapServer.csproj -nologo -v q
rm -rf /tmp/crmsoapserver && cp -r stubs/CrmSoapServer/bin/Debug/net48 /tmp/crmsoapserver
(setsid mono /tmp/crmsoapserver/CrmSoapServer.exe 8093 admin:admin >/tmp/crmsoapserver.log 2>&1 &)
for i in $(seq 1 60); do
  (exec 3<>/dev/tcp/127.0.0.1/8093) 2>/dev/null && exit 0
  sleep 1
done
cat /tmp/crmsoapserver.log
exit 1
