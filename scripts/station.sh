#!/bin/bash
# Builds SynoLio and runs it, or its tests, with the stand-ins from stubs/ (SQL Server, serial
# devices, restart command) inside a private network namespace that has only loopback.
#   scripts/station.sh start   the station, in run/ (delete run/ to start again from first run)
#   scripts/station.sh test    the tests
# Windows open on $DISPLAY; when it is not set, an Xvfb display of its own is started.
set -e
strRoot=$(cd "$(dirname "$0")/.." && pwd)
strMode=$1
strSqlExe="$strRoot/stubs/SqlServer/bin/Debug/net48/SqlServer.exe"
strTestBin="$strRoot/tests/SynoLio.Tests/bin/Debug/net48"
strXunit="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe"

# Inside the namespace: loopback, the SQL Server stand-in, the device lines, then the station
# or the tests in folder $2. Everything started here is stopped on the way out.
Inner() {
    strDir=$2
    ip link set lo up
    mkdir -p "$strDir/sqldata"
    mono "$strSqlExe" --port 14330 --data "$strDir/sqldata" > "$strDir/sqlserver.log" 2>&1 &
    intSqlPid=$!
    trap 'kill $intSqlPid 2>/dev/null; "$strRoot/stubs/Devices/devices.sh" stop "$strDir"' EXIT
    for intTry in $(seq 1 100); do
        grep -q listening "$strDir/sqlserver.log" && break
        sleep 0.1
    done
    local strPreload
    strPreload=$("$strRoot/stubs/Devices/devices.sh" start "$strDir" | sed -n 's/^PRELOAD=//p')
    export PATH="$strRoot/stubs/Devices/bin:$PATH" SYNOLIO_RUN="$strDir" SYNOLIO_SQLDATA="$strDir/sqldata"
    cd "$strDir"
    if [ "$1" = start ]; then
        LD_PRELOAD="$strPreload" mono "$strDir/SynoLio.exe" || true
        # A restart starts a new process; wait until none is left.
        while pgrep -f "mono $strDir/SynoLio.exe" > /dev/null; do sleep 1; done
    else
        local intRc=0
        rm -f "$strDir"/tests-*.xml
        LD_PRELOAD="$strPreload" mono "$strXunit" SynoLio.Tests.dll -noshadow -parallel none -notrait Category=Restart \
            -xml "$strDir/tests-1.xml" || intRc=1
        # Restarting tests relaunch this same command; see RestartTests.
        LD_PRELOAD="$strPreload" mono "$strXunit" SynoLio.Tests.dll -noshadow -parallel none -noappdomain -trait Category=Restart \
            -xml "$strDir/tests-2.xml" || intRc=1
        cat "$strDir"/tests-*.xml | grep -o '<assembly [^>]*>' | \
            awk '{ for (i = 1; i <= NF; i++) { split($i, a, "\""); if (a[1] == "passed=") p += a[2]; if (a[1] == "failed=" || a[1] == "errors=") f += a[2] } }
                 END { printf "%d passed, %d failed\n", p, f }'
        return $intRc
    fi
}

if [ "$strMode" = inner-start ] || [ "$strMode" = inner-test ]; then
    Inner "${strMode#inner-}" "$2"
    exit $?
fi

if [ -z "$DISPLAY" ]; then
    # Xvfb picks a free display and writes its number once it is ready.
    strDisplayFile=$(mktemp)
    Xvfb -displayfd 3 -screen 0 1280x1024x24 3> "$strDisplayFile" > /dev/null 2>&1 &
    intXvfbPid=$!
    trap 'kill $intXvfbPid 2>/dev/null; rm -f "$strDisplayFile"' EXIT
    for intTry in $(seq 1 100); do
        [ -s "$strDisplayFile" ] && break
        sleep 0.1
    done
    export DISPLAY=":$(head -n 1 "$strDisplayFile")"
fi
dotnet build "$strRoot/stubs/SqlServer/SqlServer.vbproj" -nologo -v q
"$strRoot/stubs/Devices/devices.sh" build
case "$strMode" in
    start)
        dotnet build "$strRoot/src/SynoLio.vbproj" -nologo -v q
        mkdir -p "$strRoot/run"
        # The settings file is copied only once, so the first-run setup is kept between starts.
        for strFile in "$strRoot"/src/bin/Debug/net48/*; do
            [ "$(basename "$strFile")" = SynoLio.exe.config ] && [ -f "$strRoot/run/SynoLio.exe.config" ] && continue
            cp "$strFile" "$strRoot/run/"
        done
        unshare -n "$0" inner-start "$strRoot/run"
        ;;
    test)
        dotnet build "$strRoot/tests/SynoLio.Tests/SynoLio.Tests.vbproj" -nologo -v q
        # Each test run starts from the shipped settings and an empty SQL Server.
        rm -rf "$strTestBin/sqldata" "$strTestBin"/*.log
        cp "$strRoot/src/App.config" "$strTestBin/SynoLio.exe.config"
        unshare -n "$0" inner-test "$strTestBin"
        ;;
    *)
        echo "usage: scripts/station.sh start|test" >&2
        exit 2
        ;;
esac
