#!/bin/sh
# Builds the program and its tests, then runs the tests under Xvfb in the Shift_JIS locale.
set -e
cd "$(dirname "$0")"
dotnet build QUALEDOR.Tests.vbproj -nologo -v q -clp:ErrorsOnly
locale -a | grep -qi '^ja_JP.sjis$' || localedef -f SHIFT_JIS -i ja_JP ja_JP.SJIS 2>/dev/null || true
# Mono's file dialogs fall back to ~/Desktop when their start folder (C:\ at the first start) is missing.
mkdir -p "$HOME/Desktop"
export LANG=ja_JP.SJIS LC_ALL=ja_JP.SJIS MONO_IOMAP=all
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48)/xunit.console.exe
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" bin/Debug/QUALEDOR.Tests.dll -noappdomain -parallel none "$@" | tee /tmp/qualedor-tests.log
summary=$(grep -E "Total: [0-9]+" /tmp/qualedor-tests.log | tail -1)
total=$(echo "$summary" | sed -E 's/.*Total: ([0-9]+).*/\1/')
failed=$(echo "$summary" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
errors=$(echo "$summary" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
echo "$((total - failed)) passed, $((failed + errors)) failed"
[ -n "$summary" ] && [ "$failed" = 0 ] && [ "$errors" = 0 ]
