#!/bin/bash
# Builds everything (program, stand-ins, tests) into bin/ and runs the tests under Mono and Xvfb.
# Installs what is missing first. "./build.sh --no-tests" only builds.
set -e
cd "$(dirname "$0")"
need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v xvfb-run >/dev/null || need+=(xvfb xauth)
command -v gcc >/dev/null || need+=(gcc)
command -v socat >/dev/null || need+=(socat)
/usr/bin/python3 -c "import pyftpdlib" 2>/dev/null || need+=(python3-pyftpdlib)
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi
command -v dotnet >/dev/null || { echo "the .NET SDK (dotnet) is required" >&2; exit 1; }
dotnet build -nologo -v q tests/DD4.Tests/DD4.Tests.vbproj
dotnet build -nologo -v q stubs/server/Server.vbproj
bash stubs/native/build.sh bin
# Mono starts no child process in a working directory written with a trailing backslash, as the
# program writes its own folder (m_AppPath): that name is a link to the folder.
ln -sfn bin 'bin\'
dotnet build -nologo -v q stubs/serial/SerialUnit.vbproj
[ "$1" = "--no-tests" ] && exit 0
export MONO_IOMAP=all
# Mono opens a serial port only through this shim when the port is a pseudo-terminal (stubs/serial).
export LD_PRELOAD=$PWD/bin/libptymodem.so
export MONO_REGISTRY_PATH=$(mktemp -d)
# The runner runs from bin/, so the program's own folder (Application.StartupPath) is bin/.
cp ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit* bin/
# In the runner's own domain the configuration is the runner's: it gets the program's appSettings.
python3 - <<'PY'
import xml.etree.ElementTree as ET
runner = ET.parse('bin/xunit.console.exe.config')
if runner.getroot().find('appSettings') is None:
    runner.getroot().insert(0, ET.parse('bin/DD4.exe.config').getroot().find('appSettings'))
    runner.write('bin/xunit.console.exe.config', encoding='utf-8', xml_declaration=True)
PY
rm -f bin/results.xml
set +e
# The tests run in the runner's own domain (no domain unload to wait on at the end); the result is
# read from the runner's XML report.
timeout -k 10 1800 xvfb-run -a mono bin/xunit.console.exe bin/DD4.Tests.dll -xml bin/results.xml -noshadow -parallel none -maxthreads 1 -appdomains denied
python3 - <<'PY'
import sys, xml.etree.ElementTree as ET
try:
    a = ET.parse('bin/results.xml').getroot().find('assembly')
except Exception as e:
    print(f"0 passed, 1 failed (no test report: {e})"); sys.exit(1)
failed = int(a.get('failed')) + int(a.get('errors', 0))
print(f"{int(a.get('passed'))} passed, {failed} failed, {a.get('skipped')} skipped")
sys.exit(1 if failed or int(a.get('total')) == 0 else 0)
PY
