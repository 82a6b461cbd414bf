#!/bin/bash
# Builds the add-in, the host's stand-ins and the tests, then runs the tests under Mono in Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build tests/FTA.Tests -c Release -nologo -v quiet
export MONO_IOMAP=all
cd tests/FTA.Tests/bin/Release/net48
xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe" FTA.Tests.dll "$@"
grep -o '<test-run [^>]*' TestResult.xml | sed -E 's/.* passed="([0-9]+)" failed="([0-9]+)".*/\1 passed, \2 failed/'
