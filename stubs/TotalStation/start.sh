#!/bin/bash
# Starts the total station stand-in: socat makes a pseudo-terminal pair, the program's end linked
# at $1 (default /tmp/melvolio-ts) and the device end answered by TotalStation.exe. Point the
# program's ComPort setting (frmZenith's port box) at $1. Stops both when killed.
# Under Debian's Mono 6.8 the program's SerialPort needs mono-config as $HOME/.mono/config.
cd "$(dirname "$0")"
port="${1:-/tmp/melvolio-ts}"
[ -f bin/Debug/net48/TotalStation.exe ] || dotnet build TotalStation.vbproj -nologo -v q >/dev/null
socat pty,raw,echo=0,link="$port" pty,raw,echo=0,link="$port-dev" & pair=$!
trap 'kill $pair $hold $ts 2>/dev/null' EXIT TERM INT
for i in $(seq 50); do [ -e "$port-dev" ] && break; sleep 0.1; done
stty -F "$port-dev" raw -echo; stty -F "$port" raw -echo
# The program opens and closes the port for each command; holding the program's end open here
# keeps its settings and stops the last close from hanging the line up.
sleep infinity <"$port" & hold=$!
mono bin/Debug/net48/TotalStation.exe "$port-dev" "${@:2}" & ts=$!
wait $ts
