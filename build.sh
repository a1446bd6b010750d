#!/usr/bin/env bash
# Builds the library, the stand-ins (with libqpro32.so) and the rest of the solution.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build NETPDEZ200.sln -nologo -v q
