#!/usr/bin/env bash
# Builds the three parts (and the stand-ins under stubs/ that HelixPile references), then runs every test project under Mono
# one test class at a time (some HelixPile tests set the shared project data).
# Usage: bash build-and-test.sh     (needs the .NET SDK and mono-complete; see README.md)
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
projects=(
  RobotOM/src/RobotOM.csproj
  FEMengine/src/FEMengine.vbproj
  HelixPile/src/HelixPile.vbproj
)
tests=(
  RobotOM/tests/RobotOM.Tests.csproj
  FEMengine/tests/FEMengine.Tests.vbproj
  HelixPile/tests/HelixPile.Tests.vbproj
)
for p in "${projects[@]}" "${tests[@]}"; do
  [ -f "$p" ] || continue
  echo "== build $p"
  dotnet build "$p" -c Release -v q -nologo -clp:ErrorsOnly
done
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
passed=0; failed=0; status=0
for p in "${tests[@]}"; do
  [ -f "$p" ] || continue
  name=$(basename "$p"); name=${name%.*}
  dll="$(dirname "$p")/bin/Release/net48/$name.dll"
  echo "== test $dll"
  out=$(mono "$runner" "$dll" -noappdomain -parallel none 2>&1) || status=1
  echo "$out"
  line=$(echo "$out" | grep -E "^\s*$name\s+Total:" | tail -1)
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  fails=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+), Failed: ([0-9]+).*/\1 \2/' | awk '{print $1+$2}')
  skips=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  [ -n "$line" ] || { echo "no summary from $name"; status=1; continue; }
  passed=$((passed + total - fails - skips)); failed=$((failed + fails))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && exit $status || exit 1
