#!/usr/bin/env bash
# Builds everything, then runs all tests under Mono and Xvfb, each test assembly with registry
# hives (HOME, MONO_REGISTRY_PATH) of its own. Exits non-zero on any failure.
set -u
cd "$(dirname "$0")"
dotnet build drariFen.slnx -nologo -v q || exit 1
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
work=$(mktemp -d)
status=0
for dll in 002_GallaRen/tests/bin/Debug/net48/GallaRen.Tests.dll 001_drariFen/tests/bin/Debug/net48/drariFen.Tests.dll; do
  run="$work/$(basename "$dll" .dll)"
  mkdir -p "$run/home" "$run/registry"
  # No app domain (Mono can hang unloading one). The wizard's Main, called by tests, reads the
  # first five command-line tokens, so "-appdomains" (read as "-a") comes after them.
  HOME="$run/home" MONO_REGISTRY_PATH="$run/registry" MONO_IOMAP=all \
    xvfb-run -a -s "-screen 0 1024x768x24" mono "$runner" "$dll" -noshadow -parallel none -noautoreporters -appdomains denied \
    >"$run/out.txt" 2>&1 || status=1
  grep -E "\[FAIL\]|^ +(Assert|Expected|Actual|Stack)|Total:" -A1 "$run/out.txt" | grep -v "^ *at " 
done
read -r total failed <<<"$(cat "$work"/*/out.txt | sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' | awk '{t+=$1; f+=$2+$3} END {print t+0, f+0}')"
echo "$((total - failed)) passed, $failed failed"
[ "$total" -gt 0 ] || status=1
exit $status
