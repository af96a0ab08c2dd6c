#!/usr/bin/env bash
# Installs what is missing, builds every project, runs every test; ends with "N passed, N failed".
set -u
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v Xvfb >/dev/null || ! dpkg -s printer-driver-cups-pdf fonts-liberation >/dev/null 2>&1; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb cups printer-driver-cups-pdf fonts-liberation >/dev/null || exit 1
fi
# Mono draws the windows' 13 px labels only in a font that fits them: Liberation Sans for "Microsoft Sans Serif".
cmp -s fontconfig/35-microsoft-sans-serif.conf /etc/fonts/conf.d/35-microsoft-sans-serif.conf || cp fontconfig/35-microsoft-sans-serif.conf /etc/fonts/conf.d/
# A PDF printer as the default printer; its files land in ~/PDF.
pgrep -x cupsd >/dev/null || cupsd
for i in $(seq 20); do lpstat -r >/dev/null 2>&1 && break; sleep 0.5; done
lpstat -p PDF >/dev/null 2>&1 || { lpadmin -p PDF -E -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null && lpadmin -d PDF; }
export MONO_IOMAP=all DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1
for project in 002_BrameNo/src/BrameNo.csproj 001_BrameNo/src/Fendezo32RS/Fendezo32RS.csproj tests/FendezoTests/FendezoTests.csproj \
    003_ValiutuKursailbEuroWS/src/ValiutuKursailbEuroWS.vbproj tests/FxRatesTests/FxRatesTests.vbproj; do
  if ! log=$(dotnet build "$project" -nologo -v q 2>&1); then
    echo "$log" | grep -E "error" | sort -u; echo "build failed: $project"; echo "0 passed, 1 failed"; exit 1
  fi
done
Xvfb :97 -screen 0 1280x1024x24 >/dev/null 2>&1 &
xvfb=$!
trap 'kill $xvfb 2>/dev/null' EXIT
sleep 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
passed=0; failed=0
for dll in tests/FendezoTests/bin/Debug/net48/FendezoTests.dll tests/FxRatesTests/bin/Debug/net48/FxRatesTests.dll; do
  out=$(cd "$(dirname "$dll")" && DISPLAY=:97 timeout 1200 mono "$runner" "$(basename "$dll")" -noshadow 2>&1)
  code=$?
  echo "$out" | grep -vE '^\s+at ' | grep -vE '^\s*$' | tail -n 40
  summary=$(echo "$out" | grep -E 'Total: [0-9]+' | tail -n 1)
  if [ -z "$summary" ]; then failed=$((failed + 1)); continue; fi
  t=$(echo "$summary" | sed -E 's/.*Total: ([0-9]+).*/\1/'); e=$(echo "$summary" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  f=$(echo "$summary" | sed -E 's/.*Failed: ([0-9]+).*/\1/'); s=$(echo "$summary" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  passed=$((passed + t - f - e - s)); failed=$((failed + f + e))
  [ $code -eq 0 ] || [ $((f + e)) -gt 0 ] || failed=$((failed + 1))
done
echo "$passed passed, $failed failed"
[ $failed -eq 0 ]
