#!/usr/bin/env bash
# Stand-in for the cable to an AML: socat joins a virtual comm port (/dev/ttyUSB0, or $AML_PORT) to the
# stand-in AML (StandInAML.exe) through a pair of pseudo-terminals, with ptyshim.so preloaded so that
# Mono's SerialPort opens them. The stand-in stores each image it receives in $AML_IMAGE
# (/tmp/aml-image.hex unless set). Build first: dotnet build stubs/StandInAML.vbproj
# With a command, runs it (shim preloaded) while the link is up; without one, keeps the link up until
# standard input ends.
set -e
here=$(cd "$(dirname "$0")" && pwd)
out=$here/bin/Debug/net48
port=${AML_PORT:-/dev/ttyUSB0}
end=$(mktemp -u /tmp/aml-end.XXXXXX)
export LD_PRELOAD=$out/ptyshim.so MONO_IOMAP=all
socat pty,raw,echo=0,link="$port" pty,raw,echo=0,link="$end" &
pids=$!
trap 'kill $pids 2>/dev/null' EXIT
until [ -e "$port" ] && [ -e "$end" ]; do sleep 0.1; done
exec 3< <(exec mono "$out/StandInAML.exe" "$end" "${AML_IMAGE:-/tmp/aml-image.hex}" 2>&1)
pids="$pids $!"
read -r line <&3 && echo "$line"   # "Stand-in AML ready on ..."
cat <&3 &
if [ $# -gt 0 ]; then "$@"; else cat > /dev/null; fi
