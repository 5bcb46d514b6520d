#!/usr/bin/env bash
# Builds, starts the site on fresh sample data (start.sh) and runs the tests in tests/ against it over HTTP.
set -euo pipefail
cd "$(dirname "$0")"
FRESH=1 bash start.sh
dotnet test tests
