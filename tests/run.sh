#!/bin/bash
# Builds the program and its tests and runs the tests under Mono: the stand-in servers started on a
# scratch data folder, an Xvfb display, backslash paths (MONO_IOMAP) and the dd/MM/yyyy dates that the
# program expects of the system.
set -e
cd "$(dirname "$0")"
export STUB_DATA="${STUB_DATA:-/tmp/metadata-stubdata}"
bash ../stubs/setup.sh "$STUB_DATA"
dotnet build -nologo -v q METADATA.Tests.vbproj
export MONO_IOMAP=all LANG=en_GB.UTF-8
# The tests' registry (Mono keeps HKEY_LOCAL_MACHINE under this folder), fresh for each run.
export MONO_REGISTRY_PATH="${MONO_REGISTRY_PATH:-$(mktemp -d)}"
RUNNER="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
set +e
# Mono can hang now and then while the runner unloads the tests' AppDomain; such a run is ended and
# run once more.
for TRY in 1 2; do
  timeout -k 30 1200 xvfb-run -a mono "$RUNNER" bin/Debug/net48/METADATA.Tests.dll -parallel none | tee /tmp/metadata-tests.log
  STATUS=${PIPESTATUS[0]}
  [ "$STATUS" = 124 ] || break
done
set -e
# The closing line that CI reads: N passed, N failed.
grep -o "Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*" /tmp/metadata-tests.log | tail -1 |
  awk -F'[:,] *' '{ printf "%d passed, %d failed\n", $2 - $4 - $6 - $8, $4 + $6 }'
exit $STATUS
