#!/usr/bin/env bash
# Builds the whole solution and runs every test project (under Xvfb: tests open forms).
set -eo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
make -s -C stubs/HtmlHelp
dotnet build UtenteMDI.sln -nologo -v q
# One test project at a time: several start servers on the fixed SQL Browser and Modbus ports.
# One X server for the whole run: -noreset keeps it from resetting while one test host leaves and the next connects.
xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" dotnet test UtenteMDI.sln --no-build -nologo -m:1 --blame-hang-timeout 10m --blame-hang-dump-type none
