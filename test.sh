#!/bin/bash
# Builds every part, stand-in and the tests, then runs all tests under Mono and Xvfb.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build CL4Suite.slnx -c Release -nologo -v q
packages="$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: //')"
export MONO_IOMAP=all
export MONO_REGISTRY_PATH="$(mktemp -d)"
# Mono keeps the user's keys (GetSetting/SaveSetting) under $HOME/.mono, so HOME moves into that folder too.
export HOME="$MONO_REGISTRY_PATH"
log="$(mktemp)"
# The runner sits beside the programs, so their start-up folder holds what ships beside them.
cp "$packages"/xunit.runner.console/2.9.3/tools/net48/xunit.* tests/bin/Release/
xvfb-run -a mono tests/bin/Release/xunit.console.exe tests/bin/Release/Tests.dll -parallel none "$@" | tee "$log"
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/Tests: \1 passed, \3 failed, \4 skipped/p' "$log" | tail -1 \
    | awk '{ $2 = $2 - $4 - $6; print }'
