#!/usr/bin/env bash
# Builds everything, starts the stand-ins (stubs/services.sh) and runs all the tests under Mono.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build tests/Tests.vbproj -nologo -v q -clp:ErrorsOnly
# The README's example of the library, built now and run once after the tests.
ex=run/example; mkdir -p "$ex"
sed -n '/^```vb$/,/^```$/p' README.md | sed '1d;$d' >"$ex/Example.vb"
echo '<Project Sdk="Microsoft.NET.Sdk"><PropertyGroup><OutputType>Exe</OutputType></PropertyGroup><ItemGroup><ProjectReference Include="../../002_DORVARO/src/DORVARO.vbproj" /></ItemGroup></Project>' >"$ex/Example.vbproj"
dotnet build "$ex/Example.vbproj" -nologo -v q -clp:ErrorsOnly -o "$ex/bin"
# The program reaches the SMS gateway stand-in as its proxy; the builds above reach NuGet without it.
export http_proxy=http://127.0.0.1:18080
bash stubs/services.sh start
trap 'bash stubs/services.sh stop' EXIT
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
set +e
# The settings window's tests need a display: a virtual one when there is none.
x=(); [ -n "${DISPLAY:-}" ] || x=(xvfb-run -a -s "-screen 0 1280x1024x24")
"${x[@]}" mono "$runner" tests/bin/Debug/net48/Tests.dll -noshadow -xml run-tests.xml
rc=$?
# The README's example, run once against the practice database the tests made.
mono "$ex/bin/Example.exe" || rc=1
set -e
python3 - <<'PY'
import xml.etree.ElementTree as ET
a = ET.parse("run-tests.xml").getroot().find("assembly")
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed, {int(a.get('skipped'))} skipped")
PY
rm -f run-tests.xml
exit $rc
