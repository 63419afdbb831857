#!/usr/bin/env bash
# Builds everything in All.slnx, then runs every test project under Mono (windows under Xvfb).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build All.slnx -nologo -v q
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
passed=0; failed=0; rc=0
for dll in 002_AIUploadClLib/tests/bin/Debug/AIUploadClLib.Tests.dll \
           001_AICOMIntegrationHUB/tests/bin/Debug/AICOMIntegrationHUB.Tests.dll; do
  [ -f "$dll" ] || continue
  xml="$(mktemp)"
  xvfb-run -a mono "$runner" "$dll" -xml "$xml" -noshadow || rc=1
  p=$(grep -o 'passed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9); f=$(grep -o 'failed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
  passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0}))
done
echo "tests: $passed passed, $failed failed"
exit $rc
