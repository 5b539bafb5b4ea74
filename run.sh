#!/usr/bin/env bash
# Builds RENROZA and starts it: MOJAMI, the main window, with the card-reader and Linkage Center
# stand-ins (stubs/readers, stubs/registry), MariaDB, the server-script stand-in and the notepad
# stand-in beside the exe. Stops on exit only what it started.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/RENROZA.vbproj
./services.sh start
trap "'$PWD/services.sh' stop" EXIT
export MONO_IOMAP=all
cd src/bin/Debug
mono RENROZA.exe
