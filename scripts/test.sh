#!/usr/bin/env bash
# Builds and runs the tests: xunit on net48 under Mono through `dotnet test` (extra arguments go to dotnet test,
# e.g. --filter). Ends with a plain "tests: N passed, N failed, N skipped" line.
set -uo pipefail
cd "$(dirname "${BASH_SOURCE[0]}")/.."
export MONO_IOMAP=all
mkdir -p .run
log=".run/test${BUILD_SLOT:+-$BUILD_SLOT}.log"
dotnet test tests/Tests.vbproj -nologo "$@" 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
summary="$(grep -Eo 'Failed: +[0-9]+, Passed: +[0-9]+, Skipped: +[0-9]+' "$log" | tail -1)"
if [ -n "$summary" ]; then
  read -r failed passed skipped < <(echo "$summary" | grep -Eo '[0-9]+' | tr '\n' ' ')
  echo "tests: $passed passed, $failed failed, $skipped skipped"
fi
exit "$rc"
