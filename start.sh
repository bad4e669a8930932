#!/bin/bash
# Starts the program the way its users start it, with the stand-ins from stubs/: builds if needed,
# starts the stand-in servers (web services and update server, the firmware and log-support FTP
# servers, an SMTP server), lets the installer stand-in leave its state, puts the stand-in host
# programs (stubs/bin) on PATH and runs bin/DD4.exe under Mono, on $DISPLAY or under xvfb-run.
# The run's state is kept in run/ (registry, device data, services, mail.log, opened.txt, the
# all-users autostart folder xdg/autostart).
# DD4_UNITS names another units file; DD4_SERIAL=COM1 (.. COM4) offers the serial stand-in unit.
set -e
cd "$(dirname "$0")"
root=$PWD
[ -f bin/DD4.exe ] && [ -f bin/libEzImage.so ] && [ -f stubs/server/bin/Debug/net48/StubServer.exe ] && [ -L 'bin\' ] || ./build.sh --no-tests
run=$root/run
mkdir -p "$run/registry" "$run/data" "$run/xdg/autostart"
[ -d "$run/services" ] || cp -r stubs/server/data "$run/services"
[ -f "$run/services/updates/RecoveryCD/EzBackupRecoveryCD.iso" ] || truncate -s 8M "$run/services/updates/RecoveryCD/EzBackupRecoveryCD.iso"
export MONO_IOMAP=all MONO_REGISTRY_PATH=$run/registry DD4_DATA=$run/data DD4_OPENED=$run/opened.txt
export DD4_UNITS=${DD4_UNITS:-$root/stubs/units.txt} PATH=$root/stubs/bin:$PATH XDG_CONFIG_DIRS=$run/xdg
bash stubs/install.sh "$MONO_REGISTRY_PATH" "$DD4_DATA"

pids=()
trap 'kill ${pids[@]} 2>/dev/null || true' EXIT
mono stubs/server/bin/Debug/net48/StubServer.exe 18080 "$run/services" >> "$run/services.log" 2>&1 & pids+=($!)
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 18021 -u YOUR_FTP_USER -P YOUR_FTP_PASSWORD -d "$run/services/firmware" >> "$run/ftp.log" 2>&1 & pids+=($!)
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 18022 -w -u webservices -P '<FTP_PASSWORD>' -d "$run/services/logsupport" >> "$run/ftp.log" 2>&1 & pids+=($!)
/usr/bin/python3 -m smtpd -n -c DebuggingServer 127.0.0.1:25 >> "$run/mail.log" 2>&1 & pids+=($!)
cd bin
if [ -n "$DD4_SERIAL" ]; then
  eval "$(bash "$root/stubs/serial/start-serial.sh" . "$DD4_SERIAL")"
  pids+=($SERIAL_UNIT_PID)
fi
if [ -n "$DISPLAY" ]; then mono DD4.exe "$@"; else xvfb-run -a -s "-screen 0 1280x900x24" mono DD4.exe "$@"; fi
