#!/bin/bash
# Starts the example with the serial device stand-ins given as arguments (reader -> COM1,
# scales -> COM2, datalogger -> COM3; all three when none are given) in its output folder.
# Feed a tag with: echo 982000000000001 > example/bin/Debug/net48/COM1.in
cd "$(dirname "$0")/.."
root=$PWD
out=$root/example/bin/Debug/net48
dotnet build example/example.vbproj -nologo -v q || exit 1
[ $# -gt 0 ] || set -- reader scales datalogger
bash stubs/devices/devices.sh start "$out" "$@" || exit 1
trap 'bash "$root/stubs/devices/devices.sh" stop "$out"' EXIT
cd "$out"
mkdir -p sessions service
for folder in sessions logger service; do
  ls $folder/*.csv >/dev/null 2>&1 || printf '982000000000001,401.5,kg\n982000000000002,388,kg\n' > $folder/sample.csv
done
LD_PRELOAD=$root/stubs/devices/bin/ptyshim.so mono example.exe
