#!/usr/bin/env bash
# Starts the line (a socat pty pair, the program's end at /dev/ttyUSB0), the logger stand-in on a
# records file (default stubs/Logger/sample.txt; further arguments go to the logger, e.g. --spoil 1)
# and the program, which opens the port through the pty shim. Closing the window ends all three.
set -e
cd "$(dirname "$0")/.."
records=$(realpath "${1:-stubs/Logger/sample.txt}")
bash build.sh
rm -f /tmp/logger-tty
socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link=/tmp/logger-tty &
line=$!
trap 'kill $line $logger 2>/dev/null' EXIT
while [ ! -e /tmp/logger-tty ]; do sleep 0.1; done
mono stubs/Logger/bin/Debug/net48/Logger.exe /tmp/logger-tty "$records" "${@:2}" &
logger=$!
MONO_IOMAP=all LD_PRELOAD="$PWD/stubs/bin/ptyshim.so" mono src/bin/Debug/net48/LoopUnload.exe
