#!/bin/bash
# Starts the example with the serial device stand-ins (reader COM1, scales COM2, data logger COM3)
# in its output folder. Feed a tag with: echo 982000000000001 > example/bin/Debug/net48/COM1.in
cd "$(dirname "$0")/.."
root=$PWD
out=$root/example/bin/Debug/net48
dotnet build example/example.vbproj -nologo -v q || exit 1
bash stubs/devices/devices.sh start "$out" reader scales datalogger || exit 1
trap 'bash "$root/stubs/devices/devices.sh" stop "$out"' EXIT
cd "$out"
mkdir -p sessions
for folder in sessions logger; do
  ls $folder/*.csv >/dev/null 2>&1 || printf '982000000000001,401.5,kg\n982000000000002,388,kg\n' > $folder/sample.csv
done
LD_PRELOAD=$root/stubs/devices/bin/ptyshim.so mono example.exe
