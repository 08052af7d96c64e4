#!/usr/bin/env bash
# Starts the site (which installs what it needs on first use), runs the tests and stops the site.
set -e -o pipefail
cd "$(dirname "$0")"
trap './site.sh stop' EXIT
SITE_URL="$(./site.sh | tail -n 1)"
export SITE_URL
dotnet test tests/Tests.vbproj | tee .run/test.log
sed -nE 's/.*Failed: +([0-9]+), Passed: +([0-9]+).*/\2 passed, \1 failed/p' .run/test.log
