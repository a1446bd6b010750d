#!/usr/bin/env bash
# Builds the library, the stand-ins (with libqpro32.so), the example and the tests, then runs the
# tests under Mono in a virtual X display (the dialogs are Windows Forms).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build NETPDEZ200.sln -nologo -v q -clp:ErrorsOnly
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
cd tests/bin/Debug/net48
MONO_IOMAP=all xvfb-run -a mono "$runner" NETPDEZ200.Tests.dll -noshadow -parallel none -xml results.xml
python3 -c "import xml.etree.ElementTree as t; a=t.parse('results.xml').getroot().find('assembly'); print(a.get('passed'), 'passed,', int(a.get('failed')) + int(a.get('errors')), 'failed')"
