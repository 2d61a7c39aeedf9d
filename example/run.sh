#!/bin/bash
# Runs the example: builds everything, starts MariaDB and the ARCA stand-in, then the program.
set -e
cd "$(dirname "$0")/.."
source scripts/servicios.sh
mono example/bin/Debug/net48/example.exe
