#!/usr/bin/env bash
# Installs what the machine lacks (Mono with Windows Forms and Visual Basic, Xvfb, a print spooler), builds the
# solution and runs every test under Mono, starting Xvfb where DISPLAY is unset.
set -uo pipefail
cd "$(dirname "$0")"
need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v Xvfb >/dev/null || need+=(xvfb xauth)
[ -x /usr/sbin/cupsd ] || need+=(cups-daemon cups-client)
if [ ${#need[@]} -gt 0 ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null || exit 1
fi
# Printing is tried on a printer that writes to nowhere.
pgrep -x cupsd >/dev/null || /usr/sbin/cupsd
for i in 1 2 3 4 5; do lpstat -r >/dev/null 2>&1 && break; sleep 1; done
lpstat -p TestPrinter >/dev/null 2>&1 || /usr/sbin/lpadmin -p TestPrinter -E -v file:///dev/null
dotnet build Renvetro.sln -nologo -clp:ErrorsOnly -v:q || exit 1
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
  xvfb=$!
  trap 'kill $xvfb 2>/dev/null' EXIT
  export DISPLAY=:97
  sleep 1
fi
export MONO_IOMAP=all
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
status=0
log=$(mktemp)
# An assembly whose runner ended without its summary counts as one failed.
unfinished=0
for t in tests/VB/bin/Debug/Renvetro.Tests.dll tests/CS/bin/Debug/Renvetro.Tests.CS.dll; do
  [ -f "$t" ] || continue
  mono "$runner" "$t" -noshadow 2>&1 | tee "$log.one"
  [ "${PIPESTATUS[0]}" -eq 0 ] || status=1
  grep -Eq 'Total: [0-9]+' "$log.one" || { unfinished=$((unfinished + 1)); status=1; echo "$t: the runner ended without its summary"; }
  cat "$log.one" >> "$log"
done
awk -F'[:,] *' -v u=$unfinished '/Total: [0-9]+, Errors/ { for (i = 1; i < NF; i++) { if ($i ~ /Total$/) t += $(i+1); if ($i ~ /Errors$/) e += $(i+1); if ($i ~ /Failed$/) f += $(i+1); if ($i ~ /Skipped$/) s += $(i+1) } }
  END { printf "%d passed, %d failed, %d skipped%s\n", t - e - f - s, e + f + u, s, u ? " (" u " assembly run(s) ended without a summary)" : "" }' "$log"
rm -f "$log" "$log.one"
exit $status
