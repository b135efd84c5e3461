#!/bin/bash
# Builds everything: ./build.sh
# Builds, starts the local servers and runs all tests: ./build.sh test
set -e
cd "$(dirname "$0")"
for n in user32 iphlpapi; do gcc -shared -fPIC -O2 -Wall -o stubs/native/lib$n.so stubs/native/$n.c; done  # Mono stand-ins for Windows DLLs
dotnet build GENEVA.sln -nologo -v q
[ "$1" = test ] || exit 0

set +e
stubs/servers.sh start || exit 1
trap 'stubs/servers.sh stop' EXIT
export MONO_IOMAP=all MONO_EVENTLOG_TYPE=local:$(mktemp -d)
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.4.1/tools/net452)
passed=0 failed=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
    rm -f "$dll.xml"
    cp "$runner"/* "$(dirname "$dll")"    # the runner beside the programs: Application.StartupPath is theirs
    timeout 1500 xvfb-run -a mono "$(dirname "$dll")/xunit.console.exe" "$dll" -noshadow -parallel none -xml "$dll.xml"
    p=$(grep -o -m1 ' passed="[0-9]*"' "$dll.xml" | tr -dc 0-9)
    f=$(grep -o -m1 ' failed="[0-9]*"' "$dll.xml" | tr -dc 0-9)
    e=$(grep -o -m1 ' errors="[0-9]*"' "$dll.xml" | tr -dc 0-9)
    passed=$((passed + ${p:-0})) failed=$((failed + ${f:-1} + ${e:-0}))
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ]
