#!/usr/bin/env bash
# Builds both programs and runs every test: bash test.sh
# The editor's tests run under Mono with xunit's console runner, the game's with dotnet test; both under Xvfb.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all ALSOFT_DRIVERS=null
out=$(mktemp -d)
status=0; passed=0; failed=0

# The editor: Visual Basic, net48, run by Mono.
if [ -f tests/EditorTests/EditorTests.vbproj ]; then
  dotnet build tests/EditorTests/EditorTests.vbproj -nologo -v q || status=1
  packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
  runner=$(find "$packages/xunit.runner.console/2.9.3" -path '*net472/xunit.console.exe' | head -n 1)
  xvfb-run -a -s "-screen 0 1280x720x24" mono "$runner" tests/EditorTests/bin/Debug/net48/EditorTests.dll \
    -noshadow -xml "$out/editor.xml" || status=1
  if [ -f "$out/editor.xml" ]; then
    passed=$((passed + $(grep -o '<assembly [^>]*' "$out/editor.xml" | sed -n 's/.* passed="\([0-9]*\)".*/\1/p' | head -n 1)))
    failed=$((failed + $(grep -o '<assembly [^>]*' "$out/editor.xml" | sed -n 's/.* failed="\([0-9]*\)".*/\1/p' | head -n 1)))
  else
    status=1
  fi
fi

# The game: C#, net10.0, MonoGame DesktopGL and SQLite; its Android host program is built too.
if [ -f tests/GameTests/GameTests.csproj ]; then
  dotnet build stubs/AndroidHost/AndroidHost.csproj -nologo -v q || status=1
  xvfb-run -a -s "-screen 0 1280x720x24" dotnet test tests/GameTests/GameTests.csproj -nologo \
    --logger "trx;LogFileName=game.trx" --results-directory "$out" || status=1
  if [ -f "$out/game.trx" ]; then
    counters=$(grep -o '<Counters [^>]*' "$out/game.trx")
    passed=$((passed + $(echo "$counters" | sed -n 's/.* passed="\([0-9]*\)".*/\1/p')))
    failed=$((failed + $(echo "$counters" | sed -n 's/.* failed="\([0-9]*\)".*/\1/p')))
  else
    status=1
  fi
fi

echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] || status=1
exit $status
