#!/usr/bin/env bash
# Builds the site, then serves src/ at /UI.GBARpt.Web with fastcgi-mono-server4 behind nginx,
# until stopped. PORT (8080) and FCGI_PORT (9000) set the ports; GBA_DATA, where it is not set
# already, points at the sample data in stubs/data.
set -e
root=$(cd "$(dirname "$0")" && pwd)
port=${PORT:-8080}
fcgi_port=${FCGI_PORT:-9000}
export GBA_DATA=${GBA_DATA:-$root/stubs/data}

dotnet build "$root/src/UIGBARptWeb.vbproj" -nologo -v q

run=$(mktemp -d)
sed -e "s|@PORT@|$port|" -e "s|@FCGI_PORT@|$fcgi_port|" -e "s|@SRC@|$root/src|" "$root/nginx.conf" > "$run/nginx.conf"
fastcgi-mono-server4 /applications=/UI.GBARpt.Web:"$root/src" /socket=tcp:127.0.0.1:$fcgi_port &
fcgi=$!
nginx -p "$run" -c "$run/nginx.conf" -g 'daemon off;' &
web=$!
trap 'kill $fcgi $web 2>/dev/null; wait; rm -rf "$run"' EXIT
trap 'exit' INT TERM

echo "GBA menu:  http://127.0.0.1:$port/UI.GBARpt.Web/FrmRptMenu.aspx?TranBNo=123&TranSubNo=4"
echo "WGBA menu: http://127.0.0.1:$port/UI.GBARpt.Web/FrmRptMenu02.aspx?TranBNo=123&TranSubNo=4&GBAEndLevelFlag=1"
wait
