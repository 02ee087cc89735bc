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
# pipes, servers) can't hold up another's. Mono can hang while unloading the tests' AppDomain after
# the last test: an assembly is given four minutes, and when it ran all its tests but never printed
# its summary, its results are counted from the per-test lines (-verbose).
for dll in "${dlls[@]}"; do
  one="$(mktemp)"
  timeout 240 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" "$PWD/$dll" -noshadow -verbose -parallel none > "$one" 2>&1 || true
  pkill -f "xunit.console.exe $PWD/$dll" || true
  grep -av '\[STARTING\]\|\[FINISHED\]' "$one" | tee -a "$out"
  name="$(basename "$dll" .dll)"
  if ! grep -Eq "Total: +[0-9]+" "$one"; then
    if grep -q "Finished: *$name" "$one"; then
      done_count=$(grep -ac '\[FINISHED\]' "$one" || true); failed=$(grep -ac '\[FAIL\]' "$one" || true)
      echo "   $name  Total: $done_count, Errors: 0, Failed: $failed, Skipped: 0 (the runner hung at exit; counted from its per-test lines)" | tee -a "$out"
    else
      echo "   $name did not finish" | tee -a "$out"; status=1
    fi
  fi
  if grep -aq '\[FAIL\]' "$one"; then status=1; fi
  rm -f "$one"
done
awk '/Total: +[0-9]+, Errors: +[0-9]+, Failed: +[0-9]+, Skipped: +[0-9]+/ && !/GRAND TOTAL/ {
  for (i = 1; i <= NF; i++) { v = $(i + 1); gsub(",", "", v)
    if ($i == "Total:") t += v; if ($i == "Errors:") e += v; if ($i == "Failed:") f += v; if ($i == "Skipped:") s += v }
} END { printf "%d passed, %d failed, %d skipped\n", t - e - f - s, f + e, s }' "$out"
grep -Eq 'Total: +[0-9]+' "$out" || status=1
exit $status
