#!/usr/bin/env bash
# Builds everything (the Windows-DLL stand-ins, the library, the program, the tests) and runs the
# tests under Mono and Xvfb, as README.md says.
set -euo pipefail
cd "$(dirname "$0")/.."
if [ -f stubs/win32/Makefile ]; then make -s -C stubs/win32; fi
dotnet build SyncFolders.slnx -nologo -v q
export PATH="$PWD/stubs/win32/bin:$PATH" MONO_IOMAP=all LD_LIBRARY_PATH="$PWD/stubs/win32/lib${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
status=0
xvfb-run -a mono "$runner" tests/SyncFolders.Tests/bin/Debug/net48/SyncFolders.Tests.dll -xml tests/results.xml -noshadow || status=$?
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("tests/results.xml").getroot().find("assembly")
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed, {a.get('skipped')} skipped")
PY
exit $status
