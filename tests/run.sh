#!/usr/bin/env bash
# Builds every project of DraleZa.sln, then runs every test assembly under tests/ with
# xunit.runner.console (net472 console) under Mono inside xvfb-run. Exits non-zero on any failure.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build DraleZa.sln -c Debug -nologo -v q -clp:ErrorsOnly
runner="$(find "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472" -name xunit.console.exe | head -1)"
mapfile -t dlls < <(find tests -path '*/bin/Debug/*.Tests.dll' -not -path '*/obj/*' | sort)
out="$(mktemp)"
status=0
# One Mono process for each test assembly, so that what one part's tests leave running (forms,
# pipes, servers) can't hold up another's; each is given at most ten minutes.
for dll in "${dlls[@]}"; do
  timeout 600 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$dll" -noshadow -parallel none 2>&1 | tee -a "$out" || status=1
done
awk '/Total: +[0-9]+, Errors: +[0-9]+, Failed: +[0-9]+, Skipped: +[0-9]+/ && !/GRAND TOTAL/ {
  for (i = 1; i <= NF; i++) { v = $(i + 1); gsub(",", "", v)
    if ($i == "Total:") t += v; if ($i == "Errors:") e += v; if ($i == "Failed:") f += v; if ($i == "Skipped:") s += v }
} END { printf "%d passed, %d failed, %d skipped\n", t - e - f - s, f + e, s }' "$out"
grep -Eq 'Total: +[0-9]+' "$out" || status=1
exit $status
