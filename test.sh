#!/usr/bin/env bash
# Builds everything, then runs every test assembly with xunit's console runner under Mono, in a
# virtual X display when there is none (the add-in's dialogs are Windows Forms). Prints the
# runners' totals as a last line "N passed, N failed"; exits non-zero when a test fails or
# nothing builds.
set -u
cd "$(dirname "$0")"
if ! dotnet build TaldeDex.slnx -nologo -clp:NoSummary -v:q; then
  echo "0 passed, 1 failed"
  exit 1
fi
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
runner=${packages%/}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  xvfb=$!
  export DISPLAY=:99
  sleep 2
fi
passed=0 failed=0
for dll in BraveNex/tests/bin/Debug/net48/BraveNex.Tests.dll TaldeDex/tests/bin/Debug/net48/TaldeDex.Tests.dll; do
  out=$(timeout 900 mono "$runner" "$dll" -noshadow -parallel none 2>&1)
  echo "$out"
  totals=$(printf '%s\n' "$out" | grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' | tail -n 1)
  if [ -z "$totals" ]; then failed=$((failed + 1)); continue; fi
  read -r total errors fails skipped < <(printf '%s\n' "$totals" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')
  passed=$((passed + total - fails - skipped))
  failed=$((failed + fails + errors))
done
[ -n "${xvfb:-}" ] && kill "$xvfb" 2>/dev/null
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
