#!/bin/sh
# Starts and stops the stand-ins for the station's serial devices: one pseudo-terminal pair
# (socat) per line, the ADAM-4050 and relay board stand-ins (mono) on their far ends, and the
# LD_PRELOAD library that lets SerialPort.Open set DTR/RTS on a pseudo-terminal.
#   devices.sh start DIR   build if needed, make the lines and links in DIR, start the stand-ins
#   devices.sh stop DIR    stop what start DIR started
#   devices.sh build       only build (needs the package registry the first time)
# See README.md for the links and files.
set -e

strHere=$(cd "$(dirname "$0")" && pwd)
strBuild="$strHere/build"
strPreload="$strBuild/ptyioctl.so"

# Builds the preload library and the two stand-in programs when missing or older than sources.
Build() {
    mkdir -p "$strBuild"
    if [ ! -f "$strPreload" ] || [ "$strHere/ptyioctl.c" -nt "$strPreload" ]; then
        gcc -shared -fPIC -O2 -Wall -o "$strPreload" "$strHere/ptyioctl.c" -ldl
    fi
    for strName in Adam4050 RelayBoard; do
        strExe="$strBuild/$strName/$strName.exe"
        if [ ! -f "$strExe" ] || [ -n "$(find "$strHere/$strName" -maxdepth 1 \( -name '*.vb' -o -name '*.vbproj' \) -newer "$strExe")" ]; then
            DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 \
                dotnet build "$strHere/$strName/$strName.vbproj" -c Release -nologo -v quiet \
                -nodeReuse:false --disable-build-servers -o "$strBuild/$strName" >&2
        fi
    done
}

# Waits up to 10 s for a path to exist.
WaitFor() {
    intTries=0
    while [ ! -e "$1" ]; do
        intTries=$((intTries + 1))
        if [ "$intTries" -gt 100 ]; then
            echo "devices.sh: $1 did not appear" >&2
            return 1
        fi
        sleep 0.1
    done
}

# Starts one pseudo-terminal pair: program side $1, far end $2 (both links in DIR).
StartLine() {
    rm -f "$strDir/$1" "$strDir/$2"
    setsid socat "pty,link=$strDir/$1,raw,echo=0" "pty,link=$strDir/$2,raw,echo=0" \
        </dev/null >>"$strDir/devices.log" 2>&1 &
    echo "$! socat $1 $2" >> "$strDir/devices.pids"
}

# Starts one stand-in program $1 on far end $2; it writes its outputs file $3 once it is ready.
StartStandIn() {
    rm -f "$strDir/$3"
    setsid mono "$strBuild/$1/$1.exe" "$strDir/$2" "$strDir" \
        </dev/null >>"$strDir/devices.log" 2>&1 &
    echo "$! $1" >> "$strDir/devices.pids"
}

Stop() {
    [ -f "$strDir/devices.pids" ] || return 0
    # Stand-ins first (listed last), then the socat pairs.
    for strPid in $(tac "$strDir/devices.pids" | cut -d' ' -f1); do
        kill "$strPid" 2>/dev/null || true
    done
    for strPid in $(cut -d' ' -f1 "$strDir/devices.pids"); do
        intTries=0
        while kill -0 "$strPid" 2>/dev/null && [ "$intTries" -lt 20 ]; do
            sleep 0.1
            intTries=$((intTries + 1))
        done
    done
    rm -f "$strDir/devices.pids" "$strDir/COM3" "$strDir/COM4" "$strDir/COM5" "$strDir/COM6" \
        "$strDir/tag" "$strDir/adam" "$strDir/relay" "$strDir/scale"
}

if [ "$1" = build ]; then
    Build
    exit 0
fi
if [ $# -ne 2 ] || { [ "$1" != start ] && [ "$1" != stop ]; }; then
    echo "usage: devices.sh start|stop DIR, or devices.sh build" >&2
    exit 2
fi
mkdir -p "$2"
strDir=$(cd "$2" && pwd)

if [ "$1" = stop ]; then
    Stop
    exit 0
fi

Build
Stop
StartLine COM3 tag
StartLine COM4 adam
StartLine COM5 relay
StartLine COM6 scale
for strLink in COM3 tag COM4 adam COM5 relay COM6 scale; do
    WaitFor "$strDir/$strLink"
done
StartStandIn Adam4050 adam adam-outputs
StartStandIn RelayBoard relay relay-outputs
WaitFor "$strDir/adam-outputs"
WaitFor "$strDir/relay-outputs"

echo "PRELOAD=$strPreload"
echo "PATH_FIRST=$strHere/bin"
echo "TAG_LINE=$strDir/COM3"
echo "TAG_FAR_END=$strDir/tag"
echo "ADAM_LINE=$strDir/COM4"
echo "ADAM_FAR_END=$strDir/adam"
echo "ADAM_INPUTS=$strDir/adam-inputs"
echo "ADAM_OUTPUTS=$strDir/adam-outputs"
echo "ADAM_OUTPUTS_LOG=$strDir/adam-outputs.log"
echo "RELAY_LINE=$strDir/COM5"
echo "RELAY_FAR_END=$strDir/relay"
echo "RELAY_INPUTS=$strDir/relay-inputs"
echo "RELAY_OUTPUTS=$strDir/relay-outputs"
echo "RELAY_OUTPUTS_LOG=$strDir/relay-outputs.log"
echo "SCALE_LINE=$strDir/COM6"
echo "SCALE_FAR_END=$strDir/scale"
echo "PIDS=$strDir/devices.pids"
echo "LOG=$strDir/devices.log"
