#!/usr/bin/env bash
# Builds the program, the stand-ins and the tests, then runs the tests one at a time under Mono.
set -uo pipefail
cd "$(dirname "$0")"
dotnet build ArOZOmega.Tests.vbproj -nologo -v q || exit 1
cd bin/Debug/net48
MONO_IOMAP=all xvfb-run -a -s "-screen 0 1280x1024x24" timeout -k 10 600 \
  mono xunit.console.exe ArOZOmega.Tests.dll -noshadow -parallel none "$@" | tee /tmp/aroz-tests.log
summary=$(grep -E "Total: [0-9]+" /tmp/aroz-tests.log | tail -1)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$summary")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$summary")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$summary")
skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$summary")
[ -n "$summary" ] || { echo "0 passed, 0 failed (no test ran)"; exit 1; }
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed"
[ "$total" -gt 0 ] && [ "$failed" -eq 0 ] && [ "$errors" -eq 0 ]
