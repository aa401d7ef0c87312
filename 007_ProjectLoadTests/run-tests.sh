#!/usr/bin/env bash
# Builds the project's own NUnit 2.6.4 load tests (007) and runs the runnable ones with the NUnit 2.6.4
# console (package NUnit.Runners) under Mono and Xvfb, with a hard time limit; prints NUnit's summary and
# exits non-zero when a test fails or the limit is hit.
# Left out by the runner's own selection (-run list; the tests stay as written):
#  - QuareTix.PV.HelperApplications.ClusterListLoad.LoadUC: [Explicit], it opens a modal window that waits
#    for a person (and reads a weather file from a fixed Windows path).
#  - ProjectLoadTests.ProjectLoadFixture.VerifyRegionalTemplates: stopped by the hidden Company relationship
#    names (README, What stays out): Load.LoadProject of the test project loads its module field's module,
#    and Save.AddDbEntryToSaveXmlList -> DBEntitySerializer.Products_PVModuleToXML reads
#    Company.LocalizedCompanyNames, whose relationship name is a placeholder. `run-tests.sh --stopped` runs it.
set -euo pipefail
cd "$(dirname "$0")/.."

RUN=()   # the runnable tests: none at present
STOPPED=(ProjectLoadTests.ProjectLoadFixture.VerifyRegionalTemplates)
if [ "${1:-}" = --stopped ]; then RUN+=("${STOPPED[@]}"); fi

dotnet build 007_ProjectLoadTests/src/ProjectLoadTests.csproj -nologo -v quiet

if [ ${#RUN[@]} -eq 0 ]; then
  echo "007 load tests: built; none runnable (left out: ${STOPPED[*]}: hidden Company relationship names; ClusterListLoad.LoadUC: waits for a person)"
  exit 0
fi

packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
console="${packages%/}/nunit.runners/2.6.4/tools/nunit-console.exe"
list=$(IFS=,; echo "${RUN[*]}")
cd 007_ProjectLoadTests/src/bin/Debug/net48
MONO_IOMAP=all timeout -k 10 300 xvfb-run -a mono "$console" ProjectLoadTests.dll \
  -nologo -noshadow -labels -timeout=60000 -run:"$list"
