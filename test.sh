#!/usr/bin/env bash
# Builds every project and runs every test (xunit under Mono, inside a virtual X display).
# Usage: ./test.sh            (needs the .NET SDK, mono-complete, xvfb and a C compiler; see README.md)
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build xl2cad.sln -nologo -v q -clp:ErrorsOnly || exit 1
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
passed=0; failed=0; status=0
for dll in out/tests/*.Tests.dll; do
  xml="out/tests/$(basename "$dll" .dll).xml"
  xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$dll" -noshadow -parallel none -xml "$xml" || status=1
  if [ -f "$xml" ]; then
    p=$(grep -o 'passed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9); f=$(grep -o 'failed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
    passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0}))
  else
    status=1
  fi
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$status" -eq 0 ] && [ "$passed" -gt 0 ]
