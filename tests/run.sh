#!/usr/bin/env bash
# Builds and runs the tests under Mono, against the PostgreSQL stand-in, on the current display.
set -e
cd "$(dirname "$0")/.."
. stubs/pg.sh
dotnet build -v q -nologo tests/ICViewLdgrTests.vbproj
MONO_IOMAP=all mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe" \
    tests/bin/Debug/net48/ICViewLdgrTests.dll --noheader --workers=0 --work=tests/bin "$@"
