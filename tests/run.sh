#!/usr/bin/env bash
# Builds every part, then runs the Visual Basic tests under Mono (on a virtual screen when
# DISPLAY is not set).
set -eo pipefail
cd "$(dirname "$0")/.."
dotnet build HostLink.slnx -nologo -v q
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe
mkdir -p stubs/bin && gcc -shared -fPIC -o stubs/bin/ptyshim.so stubs/ptyshim.c -ldl
screen=; [ -n "$DISPLAY" ] || screen="xvfb-run -a"
status=0
$screen env LD_PRELOAD="$PWD/stubs/bin/ptyshim.so" mono "$runner" tests/HostLink.Tests/bin/Debug/net48/HostLink.Tests.dll -parallel none | tee /tmp/hostlink-tests.log || status=$?
awk '/Total:/ {gsub(",", ""); print $3-$5-$7-$9 " passed, " $5+$7 " failed"}' /tmp/hostlink-tests.log
exit $status
