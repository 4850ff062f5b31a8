#!/bin/sh
# Builds the program and starts it on Mono, with Mono's registry in registry/ (outside git).
# An empty registry/ is filled with the sample file types of stubs/ first.
set -e
cd "$(dirname "$0")"
dotnet build src -nologo -v q
export MONO_REGISTRY_PATH="$PWD/registry"

key() {
    mkdir -p "$MONO_REGISTRY_PATH/ClassesRoot/$1"
    if [ -n "$2" ]; then
        printf '<values><value name="" type="string">%s</value></values>\n' "$2" > "$MONO_REGISTRY_PATH/ClassesRoot/$1/values.xml"
    fi
}
if [ -z "$(ls -A "$MONO_REGISTRY_PATH" 2>/dev/null)" ]; then
    key .txt txtfile
    key txtfile "Text Document"
    key txtfile/defaulticon "$PWD/stubs/icons/blue.ico,0"
    key .log logfile
    key logfile "Log File"
    key .exe exefile
    key exefile Application
    key .ico icofile
    key icofile Icon
    key .orphan
fi

if [ -n "$DISPLAY" ]; then
    exec mono src/bin/Debug/net48/NetTalnotraFileDefaultIconChange.exe
fi
exec xvfb-run -a mono src/bin/Debug/net48/NetTalnotraFileDefaultIconChange.exe
