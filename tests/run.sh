#!/bin/bash
# Builds everything and runs all tests: starts MariaDB on 127.0.0.1 with a fresh modfiscal
# database, the ARCA stand-in (stubs/arca) on 127.0.0.1:18080, and the tests under Xvfb.
# Arguments go to dotnet test (e.g. --filter EFacturaTests).
set -e
cd "$(dirname "$0")/.."
source scripts/servicios.sh

xvfb-run -a dotnet test tests/modFiscal.Tests.vbproj --no-build -v q --logger "console;verbosity=normal" "$@"
