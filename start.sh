#!/usr/bin/env bash
# Starts one of the programs under Mono by name: main, launcher, resources, samples,
# funders.
# Build first (./test.sh builds everything). Starts Xvfb where DISPLAY is unset, and the local
# services stand-in on 127.0.0.1:8731 where nothing answers there; both stop when the program ends
# (for the launcher, when the main program it started ends).
set -u
cd "$(dirname "$0")"
name=${1:-main}; shift || true
case "$name" in
  main)      exe=007_Renvetro/src/bin/Debug/Renvetro.exe ;;
  launcher)  exe=014_RenvetroLauncher/src/bin/Debug/Renvetro.Launcher.exe ;;
  resources) exe=002_RenvetroBppenu11AppResources/src/bin/Debug/Renvetro.Bppenu11.AppResources.exe ;;
  samples)   exe=029_RenvetroBppenu11SampleBrowser/src/bin/Debug/Renvetro.Bppenu11.SampleBrowser.exe ;;
  funders)   exe=027_RenvetroVentureCapitalBrowser/example/bin/Debug/Renvetro.VentureCapitalBrowser.Example.exe ;;
  *) echo "usage: $0 main|launcher|resources|samples|funders [arguments]" >&2; exit 2 ;;
esac
[ -f "$exe" ] || { echo "$exe is not built (run ./test.sh)" >&2; exit 1; }
started=()
trap 'kill ${started[@]} 2>/dev/null' EXIT
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :98 -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
  started+=($!)
  export DISPLAY=:98
  sleep 1
fi
if ! (exec 3<>/dev/tcp/127.0.0.1/8731) 2>/dev/null; then
  mono stubs/LocalServices/bin/Debug/LocalServices.exe --port 8731 --data "$HOME/.LocalServicesData" >/dev/null &
  started+=($!)
  for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/8731) 2>/dev/null && break; sleep 0.2; done
fi
# What the installer writes, where nothing is registered for the product (Renvetro, as 007's
# Properties.xml names it): the program that opens its plans, which the launcher starts, and its version.
main=$PWD/007_Renvetro/src/bin/Debug/Renvetro.exe
MAIN=$main csharp -e 'var k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"Software\Contoso Labs\CoreX\Renvetro");
  if (k.GetValue("CommandLine") == null) { var p = Environment.GetEnvironmentVariable("MAIN");
    k.SetValue("CommandLine", p); k.SetValue("Version", System.Reflection.AssemblyName.GetAssemblyName(p).Version.ToString()); }
  k.Close();'
MONO_IOMAP=all mono "$exe" "$@"; status=$?
# The launcher hands the plan on to the main program: the display and the services stay up for it.
if [ "$name" = launcher ]; then while pgrep -f "$main" >/dev/null; do sleep 1; done; fi
exit $status
