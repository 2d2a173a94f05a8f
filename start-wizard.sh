#!/usr/bin/env bash
# Builds the wizard, starts the stand-ins of stubs/ (stubs/services) and starts the wizard as a
# user would, under Mono with MONO_IOMAP=all and the stand-in commands of stubs/bin on PATH.
# Arguments are handed on, e.g. /dbinstall (see README: database-only start).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build -c Release -nologo -v q src/KontorR4Setup.vbproj
stubs/services
export MONO_IOMAP=all PATH="$PWD/stubs/bin:$PATH"
exe="$PWD/src/bin/Release/net48/KontorR4Setup.exe"
if [ -n "${SETUP_DIR:-}" ]; then mkdir -p "$SETUP_DIR" && cp "$(dirname "$exe")"/* "$SETUP_DIR"/ && exe="$SETUP_DIR/KontorR4Setup.exe"; fi
exec mono "$exe" "$@"
