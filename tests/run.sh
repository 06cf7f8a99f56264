#!/bin/bash
# Builds everything and runs the tests under Xvfb against the serial device stand-ins:
# reader and scales in <output>/serial, the data logger in <output>/logger.
cd "$(dirname "$0")/.."
root=$PWD
out=$root/tests/bin/Debug/net48
dotnet build tests/tests.vbproj -nologo -v q || exit 1
bash stubs/devices/devices.sh start "$out/serial" reader scales || exit 1
bash stubs/devices/devices.sh start "$out/logger" datalogger || { bash stubs/devices/devices.sh stop "$out/serial"; exit 1; }
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
runner=$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
HOME=$out LD_PRELOAD=$root/stubs/devices/bin/ptyshim.so \
  xvfb-run -a mono "$runner" "$out/tests.dll" -noshadow -xml "$out/results.xml" 2>&1 | tee "$out/results.log"
rc=${PIPESTATUS[0]}
bash stubs/devices/devices.sh stop "$out/serial"
bash stubs/devices/devices.sh stop "$out/logger"
total=$(grep -o 'total="[0-9]*"' "$out/results.xml" | head -1 | tr -dc 0-9)
failed=$(grep -o 'failed="[0-9]*"' "$out/results.xml" | head -1 | tr -dc 0-9)
echo "$((${total:-0} - ${failed:-0})) passed, ${failed:-0} failed"
[ -n "$total" ] && [ "$total" -gt 0 ] || exit 1
exit $rc
