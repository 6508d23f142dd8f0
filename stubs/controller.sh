#!/usr/bin/env bash
# Starts the controller stand-in on a serial line made of a pty pair (Debian's socat), builds first
# what it needs (the LD_PRELOAD shim ptyshim.so and ControllerStandIn.exe), and prints the port
# path to type into the program's port box. Ctrl+C stops both.
#   bash stubs/controller.sh build            only builds
#   bash stubs/controller.sh [stand-in options: --version E10 --model 4TCA1Y000 --serial 1234567
#                             --registers FILE]
set -euo pipefail
here="$(cd "$(dirname "$0")" && pwd)"
mkdir -p "$here/bin"
if [ ! -e "$here/bin/ptyshim.so" ] || [ "$here/ptyshim.c" -nt "$here/bin/ptyshim.so" ]; then
    gcc -shared -fPIC -O2 -o "$here/bin/ptyshim.so" "$here/ptyshim.c" -ldl
fi
dotnet build "$here/ControllerStandIn/ControllerStandIn.vbproj" -v q -nologo -nodeReuse:false >/dev/null
[ "${1:-}" = "build" ] && exit 0

line="$(mktemp -d)"
socat pty,raw,echo=0,link="$line/port" pty,raw,echo=0,link="$line/controller" &
socat_pid=$!
trap 'kill $socat_pid $standin_pid 2>/dev/null; rm -rf "$line"' EXIT
while [ ! -e "$line/port" ] || [ ! -e "$line/controller" ]; do sleep 0.1; done
LD_PRELOAD="$here/bin/ptyshim.so" mono "$here/ControllerStandIn/bin/Debug/ControllerStandIn.exe" "$line/controller" "$@" &
standin_pid=$!
echo "Port for the program: $line/port"
wait $standin_pid
