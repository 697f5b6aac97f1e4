#!/usr/bin/env bash
# Builds everything and runs every test project under Mono with xunit's console runner, on a
# display from Xvfb. Ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")"
dotnet build All.sln -nologo -v q || exit 1
export TEMP=${TEMP:-/tmp} MONO_IOMAP=all
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48
passed=0
failed=0
for dll in */tests/bin/Debug/net48/*.Tests.dll; do
    dir=$(dirname "$dll")
    # The runner is copied beside the tests, so that Application.StartupPath is the tests' folder.
    cp "$runner"/* "$dir"/
    out=$(cd "$dir" && timeout 1500 xvfb-run -a mono xunit.console.exe "$(basename "$dll")" -noshadow 2>&1)
    echo "$out"
    line=$(echo "$out" | grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" | tail -1)
    if [ -z "$line" ]; then
        failed=$((failed + 1))
        continue
    fi
    read -r total errors fails skipped <<<"$(echo "$line" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')"
    passed=$((passed + total - fails - skipped))
    failed=$((failed + fails + errors))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
