#!/usr/bin/env bash
# Builds every part into Client/ and runs the test assemblies under Mono, in a display of
# their own (xvfb-run), with a temporary registry and home folder.
# Prints the closing line "N passed, N failed"; exits non-zero on any failure.
set -u
cd "$(dirname "$0")/.."
dotnet build KB.slnx -nologo -v q -clp:ErrorsOnly || exit 1

runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
scratch=$(mktemp -d)
mkdir -p "$scratch/registry" "$scratch/home"
passed=0; failed=0; status=0
for dll in tests/KB.CSharpTests/bin/Debug/KB.CSharpTests.dll tests/KB.Tests/bin/Debug/KB.Tests.dll; do
  HOME=$scratch/home MONO_REGISTRY_PATH=$scratch/registry MONO_IOMAP=all \
    xvfb-run -a timeout 1500 mono "$runner" "$dll" -noappdomain -parallel none "$@" 2>&1 | tee "$scratch/out.txt"
  [ "${PIPESTATUS[0]}" -eq 0 ] || status=1
  line=$(grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' "$scratch/out.txt" | tail -1)
  if [ -z "$line" ]; then grep -qE 'Total: 0$' "$scratch/out.txt" || status=1; continue; fi
  read -r total errors fails skipped <<<"$(echo "$line" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')"
  passed=$((passed + total - errors - fails - skipped)); failed=$((failed + errors + fails))
done
rm -rf "$scratch"
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] || status=1
exit $status
