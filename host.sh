#!/bin/bash
# Starts the host example: ./host.sh MODEL.xml STEP...  (it needs a display: xvfb-run -a ./host.sh ...)
set -e
here="$(cd "$(dirname "$0")" && pwd)"
dotnet build "$here/stubs/EAHost" -c Release -nologo -v quiet >/dev/null
MONO_IOMAP=all exec mono "$here/stubs/EAHost/bin/Release/net48/EAHost.exe" "$@"
