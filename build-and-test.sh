#!/usr/bin/env bash
# Builds AlleRel.sln and runs each test project of the solution (tests/*.Tests) under Mono with
# the xunit console runner; with no display, under xvfb-run. Fails when the build or a test fails.
set -euo pipefail
cd "$(dirname "$0")"
# the stand-in devices in stubs/ (C, built with cc) first: PridaVo's build copies stubs/sdr/bin beside PridaVo.exe
cc -O2 -o stubs/rotor/rotorsim stubs/rotor/rotorsim.c
cc -shared -fPIC -o stubs/rotor/libptyshim.so stubs/rotor/ptyshim.c -ldl
cc -O2 -o stubs/rig/rigsim stubs/rig/rigsim.c
sh stubs/sdr/build.sh
dotnet build AlleRel.sln -nologo -v q
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
runner="$packages/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe"
# the logger's paths hold backslashes: as its start command, the tests run with MONO_IOMAP=all
export MONO_IOMAP=all
# the radio tests open a pseudo-terminal as a serial port, which Mono does only with the modem-line shim
export LD_PRELOAD="$PWD/stubs/rotor/libptyshim.so"
# a mono that crashes or hangs fails the run instead of stalling it: no-gdb-backtrace skips Mono's crash dumper, which
# can hang after a native abort, and each test assembly (the longest ~6 min) is killed after 15 min with the programs
# its tests started; stdin is not the terminal, or mono in timeout's process group stops at its first colour
export MONO_DEBUG=no-gdb-backtrace
run=(timeout -k 30 900 mono)
# -noreset: Xvfb resets when its last client (a program a test started) leaves, and refuses connections meanwhile
if [ -z "${DISPLAY:-}" ] && command -v xvfb-run >/dev/null; then run=(xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" "${run[@]}"); fi
status=0
for project in $(dotnet sln AlleRel.sln list | tr '\\' / | grep '^tests/.*\.Tests\.[a-z]*proj$'); do
  name=$(basename "${project%.*}")
  "${run[@]}" "$runner" "$(dirname "$project")/bin/Debug/net48/$name.dll" -nologo -noshadow </dev/null || status=1
done
exit $status
