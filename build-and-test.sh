#!/usr/bin/env bash
# Builds every project of QuareTix.sln and runs all tests (xunit under Mono; windows under Xvfb).
# The test projects run one after another, each with its own X display: several test hosts on one
# display fail to open it. Mono's test host now and then crashes after the tests have run, or can't
# open its X display; such a project is run once more.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build QuareTix.sln -nologo -v quiet
run() { timeout -k 30 900 xvfb-run -a dotnet test "$1" --no-build -nologo --blame-hang-timeout 120s 2>&1 | tee "$2"; }
status=0
out=$(mktemp)
for project in $(dotnet sln QuareTix.sln list | grep -E '^tests/.*\.csproj$'); do
  if ! run "$project" "$out"; then
    if grep -qE "Test host process crashed|Could not open display" "$out"; then
      echo "test host crashed or had no display: running $project once more"
      run "$project" "$out" || status=1
    else
      status=1
    fi
  fi
done
./007_ProjectLoadTests/run-tests.sh || status=1
exit $status
