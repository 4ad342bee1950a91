#!/usr/bin/env bash
# Starts the updater as on its machine, with stand-ins: the update-server stand-in serves the WinSys
# stand-in at /download/WinSys.exe, a native process named WinSys (a copy of sleep) is the old,
# running program, and http_proxy points the updater's fixed address at the server.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
port=${PORT:-8470}
for p in src stubs/UpdateServer stubs/WinSys; do dotnet build -v q "$root/$p" >/dev/null; done
run=$(mktemp -d)
cd "$run"
mkdir -p www/download /_temp
cp "$root/stubs/WinSys/bin/Debug/net48/WinSys.exe" www/download/
# Mono starts C:\_temp\WinSys.exe as /_temp/WinSys.exe; the download lands in this folder under its plain name.
ln -sfn "$run/C:\\_temp\\WinSys.exe" /_temp/WinSys.exe
cp /bin/sleep WinSys
./WinSys 600 & old=$!
mono "$root/stubs/UpdateServer/bin/Debug/net48/UpdateServer.exe" www "$port" & server=$!
trap 'kill $server $old 2>/dev/null' EXIT
echo "in $run: old WinSys runs as process $old"
code=0
http_proxy=http://127.0.0.1:$port xvfb-run -a mono "$root/src/bin/Debug/net48/AutoUpdateWinSys.exe" || code=$?
echo "updater exited: $code"
wait $old || echo "old WinSys ended: $?"
sleep 1
ls -l "C:\\_temp\\WinSys.exe"
cat WinSys.log
