#!/usr/bin/env bash
# Starts the site (scripts/start.sh), then builds and runs the tests in tests/ against it.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
bash "$root/scripts/start.sh"
dotnet test "$root/tests" -nologo
