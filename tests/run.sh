#!/usr/bin/env bash
# Builds every part (XTAdmin.slnx) and runs every test assembly under Xvfb. Run it as root: the
# device stand-in binds ports below 1024. Ends with the line "N passed, N failed".
cd "$(dirname "$0")/.." || exit 1
# One Xvfb, never reset, for every assembly: a display that is starting or resetting refuses clients.
[ -n "$TESTS_XVFB" ] || TESTS_XVFB=1 exec xvfb-run -a -s "-screen 0 1280x1024x24 -noreset" bash tests/run.sh
dotnet build XTAdmin.slnx -nologo -v q || exit 1
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
passed=0
failed=0
for dll in tests/bin/Debug/net48/Tests.dll tests/Main*/bin/Debug/net48/Main*.dll; do
    [ -f "$dll" ] || continue
    out=$(mono "$runner" "$dll" -noshadow 2>&1)
    echo "$out"
    set -- $(echo "$out" | sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p')
    if [ $# -eq 4 ]; then
        passed=$((passed + $1 - $2 - $3 - $4))
        failed=$((failed + $2 + $3))
    else
        failed=$((failed + 1))
    fi
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
