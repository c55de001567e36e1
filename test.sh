#!/usr/bin/env bash
# Starts the site and database as start.sh does, runs the tests against them, then stops them.
set -u
root=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
cd "$root"
url=$(./start.sh) || exit 1
export SITE_URL=${url%%/src/*}
dotnet test tests/App.Tests/App.Tests.vbproj -nologo
rc=$?
./start.sh stop
exit $rc
