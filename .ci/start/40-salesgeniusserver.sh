#!/bin/bash
# Builds and starts the stand-in for the 002 add-in's server (stubs/SalesGeniusServer) on
# 127.0.0.1:8642 with fresh data in /tmp/salesgenius-data and the test account
# tester@example.com / secret, then waits until it answers; and a second one on 127.0.0.1:8643
# that finds every plug-in version out of date.
set -euo pipefail
cd "$(dirname "$0")/../.."
source .ci/stand-in.bash
out=/tmp/salesgenius-server
data=/tmp/salesgenius-data
build_stand_in SalesGeniusServer $out
rm -rf $data
mono $out/SalesGeniusServer.exe adduser $data tester@example.com secret "Test User"
start_stand_in $out/SalesGeniusServer.exe 8642 /tmp/salesgenius-server.log $data
rm -rf $data-outdated
start_stand_in $out/SalesGeniusServer.exe 8643 /tmp/salesgenius-outdated.log $data-outdated --min-version=99.0
