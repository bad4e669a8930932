#!/bin/bash
# Puts the serial stand-in unit (SerialUnit.vb) on a serial port for the program: socat makes a
# pseudo-terminal, links it as DIR/PORT and runs the unit on its far end. Mono's SerialPort opens a
# port name such as "COM1" as a file path, so DIR must be the program's working directory.
# Usage: stubs/serial/start-serial.sh DIR [PORT]          (PORT: COM1 .. COM4, default COM1)
# Prints, as shell lines to eval before starting the program:
#   export LD_PRELOAD=...       bin/libptymodem.so (stubs/native/ptymodem.c): lets Mono open a
#                               pseudo-terminal as a serial port
#   SERIAL_UNIT_PID=...         socat's pid; kill it to take the unit away
# The program looks for a unit on COM1..COM4 only when Preferences says so: registry value
# HKLM\Software\DPS\DupliDisk-4\Prefernces "Serial Ports Search" = "Yes". The unit keeps its state
# in $DD4_DATA/serial-unit.
set -e
here=$(cd "$(dirname "$0")" && pwd)
root=$(dirname "$(dirname "$here")")
dir=$(cd "${1:?usage: start-serial.sh DIR [PORT]}" && pwd)
port=${2:-COM1}
exe=$here/bin/SerialUnit.exe
shim=$root/bin/libptymodem.so
command -v socat >/dev/null || { echo "socat is required (apt-get install socat)" >&2; exit 1; }
[ -f "$exe" ] || dotnet build -nologo -v q "$here/SerialUnit.vbproj" >&2
[ -f "$shim" ] || bash "$root/stubs/native/build.sh" "$root/bin" >&2
rm -f "$dir/$port"
setsid socat pty,raw,echo=0,link="$dir/$port" EXEC:"mono $exe" </dev/null >/dev/null 2>>"$dir/$port.log" &
pid=$!
for _ in $(seq 50); do [ -e "$dir/$port" ] && break; sleep 0.1; done
[ -e "$dir/$port" ] || { echo "socat did not make $dir/$port (see $dir/$port.log)" >&2; exit 1; }
echo "export LD_PRELOAD=$shim${LD_PRELOAD:+:$LD_PRELOAD}"
echo "SERIAL_UNIT_PID=$pid"
