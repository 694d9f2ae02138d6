#!/usr/bin/env bash
# Builds and starts the page (serve.sh), then runs the tests against it as served.
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p run
bash serve.sh > run/serve.log 2>&1 & server=$!
trap 'kill $server 2>/dev/null; wait $server || true' EXIT
until curl -sf -o /dev/null http://127.0.0.1:8080/PF/EmployeeRights.aspx; do
    kill -0 $server 2>/dev/null || { cat run/serve.log; exit 1; }
    sleep 1
done
dotnet test tests/PageTests.vbproj
