#!/usr/bin/env bash
# Installs what the site and its tests need, starts the site, runs the tests and stops the site.
set -e -o pipefail
cd "$(dirname "$0")"
apt-get update
DEBIAN_FRONTEND=noninteractive apt-get install -y mono-fastcgi-server4 mono-mcs nginx curl
trap './site.sh stop' EXIT
SITE_URL="$(./site.sh | tail -n 1)"
export SITE_URL
dotnet test tests/Tests.vbproj | tee .run/test.log
sed -nE 's/.*Failed: +([0-9]+), Passed: +([0-9]+).*/\2 passed, \1 failed/p' .run/test.log
