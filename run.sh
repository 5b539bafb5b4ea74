#!/usr/bin/env bash
# Builds RENROZA and starts it: MOJAMI, the main window, with the card-reader and Linkage Center
# stand-ins (stubs/readers, stubs/registry), MariaDB, the server-script stand-in and the notepad
# stand-in on the PATH. Stops on exit only what it started.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/RENROZA.vbproj
dotnet build stubs/notepad/notepad.vbproj
./services.sh start
trap "'$PWD/services.sh' stop" EXIT
export PATH=$PWD/stubs/notepad/bin/Debug:$PATH
export MONO_IOMAP=all
cd src/bin/Debug
mono RENROZA.exe
