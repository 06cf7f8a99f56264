#!/bin/bash
# Stand-in for the serial devices (a device is hardware and is not rebuilt), written for this project.
# usage: devices.sh start DIR KIND...  (KIND: reader -> COM1, scales -> COM2, datalogger -> COM3)
#        devices.sh stop DIR
set -e
here=$(cd "$(dirname "$0")" && pwd)
[ $# -ge 2 ] || { echo "usage: $0 start DIR KIND... | stop DIR" >&2; exit 2; }
cmd=$1; dir=$2; shift 2

stopAll() {
  local pids
  pids=$(cat "$dir/devices.pid" 2>/dev/null || true)
  [ -z "$pids" ] || kill $pids 2>/dev/null || true
  for i in $(seq 50); do kill -0 $pids 2>/dev/null || break; sleep 0.1; done
  rm -f "$dir"/COM[0-9] "$dir"/COM[0-9].dev "$dir"/COM[0-9].in "$dir/devices.pid"
}

case $cmd in
stop) stopAll; exit 0 ;;
start) ;;
*) echo "usage: $0 start DIR KIND... | stop DIR" >&2; exit 2 ;;
esac

mkdir -p "$here/bin" "$dir/logger"
dir=$(cd "$dir" && pwd)
gcc -shared -fPIC -o "$here/bin/ptyshim.so" "$here/ptyshim.c" -ldl
out=$(dotnet build -nologo -v q "$here/device.vbproj" 2>&1) || { echo "$out" >&2; exit 1; }
cd "$dir"
ports=""
for kind in "$@"; do
  case $kind in
  reader) n=1 model=Stick ;;
  scales) n=2 model=Bench ;;
  datalogger) n=3 model=Logger ;;
  *) echo "unknown kind: $kind" >&2; exit 2 ;;
  esac
  rm -f COM$n COM$n.dev COM$n.in COM$n.log
  mkfifo COM$n.in
  socat pty,link=COM$n,raw,echo=0 pty,link=COM$n.dev,raw,echo=0 </dev/null >COM$n.log 2>&1 &
  echo $! >>devices.pid
  for i in $(seq 100); do [ -e COM$n.dev ] && break; sleep 0.1; done
  mono "$here/bin/device.exe" "$PWD/COM$n.dev" $kind $model "$PWD/logger" 0<>COM$n.in >>COM$n.log 2>&1 &
  echo $! >>devices.pid
  ports="$ports $n"
done
for n in $ports; do
  for i in $(seq 200); do grep -qx ready COM$n.log && continue 2; sleep 0.1; done
  echo "COM$n device did not get ready:" >&2; cat COM$n.log >&2; stopAll; exit 1
done
