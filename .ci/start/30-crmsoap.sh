#!/bin/bash
# Builds and starts the CRM SOAP stand-in (stubs/CrmSoapServer) on 127.0.0.1:8093 with the user
# admin/admin, and waits until it answers.
set -euo pipefail
cd "$(dirname "$0")/../.."
dotnet build stubs/CrmSoapServer/CrmSoapServer.csproj -v q -nologo >/dev/null
if ! curl -s -o /dev/null http://127.0.0.1:8093/; then
  nohup mono stubs/CrmSoapServer/bin/Debug/net48/CrmSoapServer.exe 8093 admin:admin >/tmp/crmsoap.log 2>&1 &
  for i in $(seq 1 30); do curl -s -o /dev/null http://127.0.0.1:8093/ && break; sleep 1; done
fi
curl -s -o /dev/null http://127.0.0.1:8093/
