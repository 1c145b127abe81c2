#!/bin/bash
# Builds the program, the stand-ins and the tests, then runs the tests under Mono on a virtual
# display, with the stand-in web service (127.0.0.1:8080) and FTP server (2121) running; they are
# stopped after. The tests get a home of their own, so the settings (registry) they write stay there.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/Melvolio.Tests/Melvolio.Tests.vbproj -nologo -v q
dotnet build stubs/WebService/WebService.vbproj -nologo -v q
dotnet build stubs/Ftp/Ftp.vbproj -nologo -v q
runner="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
out="$PWD/tests/Melvolio.Tests/bin/Debug/net48"
export HOME="$(mktemp -d)" MONO_IOMAP=all
mono stubs/WebService/bin/Debug/net48/WebService.exe 8080 >"$HOME/web.log" 2>&1 & web=$!
mono stubs/Ftp/bin/Debug/net48/Ftp.exe 2121 "$HOME/uploads" >"$HOME/ftp.log" 2>&1 & ftp=$!
trap 'kill $web $ftp 2>/dev/null' EXIT
sleep 2
# Started outside its folder, as start.sh does, so Support File Path falls back to the program folder.
cd "$HOME"
# The verdict is read from the results file, since Mono's runner may crash on its way out after
# the last test has finished. It may also hang there, unloading the tests' domain (a Timer thread
# aborted mid-sort, and Environment.Exit waiting on the unload): then it is stopped a minute after
# "Finished:", and the verdict is counted from the per-test lines that -verbose printed. A runner
# that the runtime aborted (Mono's crash report may then hang), or that printed nothing for ten
# minutes, is stopped too. libgdiplus may free a font twice when the finalizer and the UI thread
# both use fonts, so a run that the runtime aborted is made once more; a second abort fails. A
# larger nursery makes the collections, and so the finalizer's runs among the steps, fewer.
export MONO_GC_PARAMS=nursery-size=64m
set +e
for attempt in 1 2; do
  log="$HOME/runner$attempt.log"
  rm -f "$HOME/rc" "$HOME/results.xml"
  (xvfb-run -a mono "$runner" "$out/Melvolio.Tests.dll" -noshadow -parallel none -verbose -xml "$HOME/results.xml" "$@"
   echo $? >"$HOME/rc") 2>&1 | tee "$log" & tests=$!
  left=60 idle=0 size=0
  while [ ! -f "$HOME/rc" ] && [ "$left" -gt 0 ] && [ "$idle" -lt 600 ]; do
    sleep 1
    grep -q -e "^  Finished:" -e "Native Crash Reporting" "$log" && left=$((left - 1))
    now=$(stat -c %s "$log"); [ "$now" = "$size" ] && idle=$((idle + 1)) || idle=0; size=$now
  done
  [ -f "$HOME/rc" ] || { echo "runner hung or aborted: stopped"; pkill -KILL -f "^mono .*$out/Melvolio.Tests.dll"; }
  wait $tests
  grep -q "^  Finished:" "$log" || ! grep -q "Native Crash Reporting" "$log" && break
  [ "$attempt" = 1 ] && echo "the runtime aborted: the tests run once more"
  # The tests find their uploads by name, so those of the aborted run go.
  rm -rf "$HOME/uploads"/*
done
rc=$(cat "$HOME/rc" 2>/dev/null)
attr() { grep -o "<assembly [^>]*" "$HOME/results.xml" 2>/dev/null | grep -o " $1=\"[0-9]*\"" | grep -o "[0-9]*"; }
passed=$(attr passed); failed=$(attr failed); errors=$(attr errors)
if [ -z "$passed" ] && grep -q "^  Finished:" "$log"; then
  failed=$(grep -c "\[FAIL\]$" "$log"); errors=0
  passed=$(($(grep -c "\[FINISHED\] Time:" "$log") - failed))
fi
[ -n "$passed" ] || { echo "no test results (runner exit code $rc)"; exit 1; }
echo "$passed passed, $((failed + errors)) failed"
[ "$passed" -gt 0 ] && [ "$failed" = 0 ] && [ "$errors" = 0 ]
