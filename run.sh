#!/usr/bin/env bash
# Builds RENROZA and starts it: MOJAMI, the main window, with the card-reader and Linkage Center
# stand-ins (stubs/readers, stubs/registry) and MariaDB. Stops on exit only what it started.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/RENROZA.vbproj
started=""
if ! src/Database/mariadb.sh running; then started=1; fi
src/Database/mariadb.sh start
stop() { if [ -n "$started" ]; then src/Database/mariadb.sh stop; fi; }
trap stop EXIT
export MONO_IOMAP=all
export SCAPI_READERS=${SCAPI_READERS:-$PWD/stubs/readers}
export AMI_REGISTRY=${AMI_REGISTRY:-$PWD/stubs/registry}
cd src/bin/Debug
mono RENROZA.exe
