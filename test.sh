#!/usr/bin/env bash
# Does what start.sh does, then runs the tests against the started site and MariaDB.
set -euo pipefail
cd "$(dirname "$0")"
bash start.sh
dotnet test tests/App.Tests/App.Tests.vbproj -nologo
