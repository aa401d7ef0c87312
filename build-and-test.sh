#!/usr/bin/env bash
# Builds every project of QuareTix.sln and runs all tests (xunit under Mono; windows under Xvfb).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build QuareTix.sln -nologo -v quiet
timeout -k 30 1800 xvfb-run -a dotnet test QuareTix.sln --no-build -nologo --blame-hang-timeout 120s
./007_ProjectLoadTests/run-tests.sh
