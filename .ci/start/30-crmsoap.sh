#!/bin/bash
# Builds and starts the CRM SOAP stand-in (stubs/CrmSoapServer) on 127.0.0.1:8093 with the user
# admin/admin, and waits until it answers.
set -euo pipefail
cd "$(dirname "$0")/../.."
source .ci/stand-in.bash
build_stand_in CrmSoapServer /tmp/crmsoapserver
start_stand_in /tmp/crmsoapserver/CrmSoapServer.exe 8093 /tmp/crmsoapserver.log admin:admin
