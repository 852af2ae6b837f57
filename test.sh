#!/bin/bash
# Builds everything, then runs each part's tests under Mono with xunit's console runner, under
# Xvfb, each run stopped after 20 minutes. Each test folder runs from a temporary copy, since the
# programs keep their data beside themselves, with temporary registries. The last line is
# "N passed, N failed".
cd "$(dirname "$0")" || exit 1
dotnet build QUARAREN.slnx -nologo -v q -clp:ErrorsOnly\;NoSummary || exit 1
work=$(mktemp -d)
passed=0
failed=0
for part in 001_Converter/tests/bin/Debug/net48/Converter 002_QUARAREN/tests/bin/Debug/net48/QUARAREN 003_SynoNo/tests/bin/Debug/net48/SynoNo; do
    name=$(basename "$part")
    cp -r "$(dirname "$part")" "$work/$name"
    MONO_IOMAP=all MONO_REGISTRY_PATH="$work/$name.registry" COREDLL_REGISTRY="$work/$name.coredll" \
        timeout 1200 xvfb-run -a mono "$work/$name/xunit.console.exe" "$work/$name/$name.Tests.dll" -noshadow -parallel none \
        2>&1 | tee "$work/$name.log"
    summary=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" "$work/$name.log" | tail -1)
    if [ -z "$summary" ]; then
        failed=$((failed + 1))
        continue
    fi
    total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$summary")
    bad=$(sed -E 's/.*Errors: ([0-9]+), Failed: ([0-9]+).*/\1 + \2/' <<<"$summary")
    skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$summary")
    passed=$((passed + total - $bad - skipped))
    failed=$((failed + $bad))
done
rm -rf "$work"
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
