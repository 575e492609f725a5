#!/usr/bin/env bash
# Starts a program with device stand-ins: one stubs/device.py per product named (QSB-S or EQUAD),
# linked as /dev/ttyUSB0, /dev/ttyUSB1, ... with serial numbers 1001, 1002, ..., the pty library
# preloaded, under Xvfb when there is no display. While it runs, a line written to
# /tmp/ttyUSBn.in moves stand-in n, e.g. echo "turn 100" > /tmp/ttyUSB0.in (see device.py).
# Usage: bash stubs/with-devices.sh PROGRAM.exe PRODUCT...
set -eu
here=$(cd "$(dirname "$0")" && pwd)
program=$(realpath -m "$1"); shift
gcc -shared -fPIC -o "$here/ptyshim.so" "$here/ptyshim.c" -ldl
dotnet build "$here/../SyreLix.slnx" -nologo -v q >/dev/null
pids=()
trap 'kill "${pids[@]}" 2>/dev/null' EXIT
n=0
for product in "$@"; do
  rm -f "/tmp/ttyUSB$n.in"; mkfifo "/tmp/ttyUSB$n.in"
  python3 "$here/device.py" --product "$product" --serial $((1001 + n)) --link "/dev/ttyUSB$n" <>"/tmp/ttyUSB$n.in" &
  pids+=($!)
  n=$((n + 1))
done
sleep 1
cd "$(dirname "$program")"
export LD_PRELOAD="$here/ptyshim.so" MONO_IOMAP=all
if [ -n "${DISPLAY:-}" ]; then mono "$program"; else xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" mono "$program"; fi
