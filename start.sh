#!/usr/bin/env bash
# Starts MorseKeyerEL against the WinKeyer stand-in: builds what is missing, joins COM3 (the keyer)
# and COM4 (the input port) to pseudo-terminals in the program's folder, runs the stand-in on
# COM3 with its output in winkeyer.log, and starts the program there (under xvfb-run when there
# is no display). Another program talks to the input port through src/bin/Debug/net48/COM4.peer.
# Closing the program ends everything this script started.
set -e
root=$(cd "$(dirname "$0")" && pwd)
out=$root/src/bin/Debug/net48
standin=$root/stubs/WinKeyer/bin/Debug/net10.0/WinKeyerStandIn.dll
modemlines=$root/stubs/modemlines/modemlines.so
[ -f "$out/MorseKeyerEL.exe" ] || dotnet build "$root/src" -v q
[ -f "$standin" ] || dotnet build "$root/stubs/WinKeyer" -v q
[ -f "$modemlines" ] || gcc -shared -fPIC -o "$modemlines" "$root/stubs/modemlines/modemlines.c" -ldl

pids=()
trap 'kill "${pids[@]}" 2>/dev/null; rm -f "$out/COM3" "$out/COM4" "$out/COM4.peer"' EXIT
socat pty,raw,echo=0,link="$out/COM3" EXEC:"dotnet $standin ${POT_POSITION:-0.5}" 2>"$root/winkeyer.log" & pids+=($!)
socat pty,raw,echo=0,link="$out/COM4" pty,raw,echo=0,link="$out/COM4.peer" & pids+=($!)
for i in $(seq 50); do [ -e "$out/COM3" ] && [ -e "$out/COM4.peer" ] && break; sleep 0.1; done

cd "$out"
run=(env MONO_IOMAP=all LD_PRELOAD="$modemlines" mono MorseKeyerEL.exe)
if [ -z "$DISPLAY" ]; then xvfb-run -a "${run[@]}"; else "${run[@]}"; fi
