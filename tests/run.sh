#!/usr/bin/env bash
# The build-and-test command: starts the site through start.sh on its own ports with the tests'
# data, waits until a menu page answers (the first request compiles the pages), runs the tests,
# then stops the site.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
export PORT=${TEST_PORT:-8091} FCGI_PORT=${TEST_FCGI_PORT:-9091}
GBA_DATA="$root/tests/data" "$root/start.sh" &
site=$!
trap 'kill $site; wait $site || true' EXIT

export GBA_SITE=http://127.0.0.1:$PORT/UI.GBARpt.Web
for i in $(seq 60); do
    curl -sf -m 300 -o /dev/null "$GBA_SITE/FrmRptMenu.aspx" && break
    sleep 2
done
dotnet test "$root/tests/UIGBARptWeb.Tests.vbproj" -nologo
