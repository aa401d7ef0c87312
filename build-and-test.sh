#!/usr/bin/env bash
# Builds every project of QuareTix.sln and runs all tests (xunit under Mono; windows under Xvfb).
# The test projects run one after another, each with its own X display: several test hosts on one
# display fail to open it.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build QuareTix.sln -nologo -v quiet
status=0
for project in $(dotnet sln QuareTix.sln list | grep -E '^tests/.*\.csproj$'); do
  timeout -k 30 900 xvfb-run -a dotnet test "$project" --no-build -nologo --blame-hang-timeout 120s || status=1
done
./007_ProjectLoadTests/run-tests.sh || status=1
exit $status
