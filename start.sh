#!/usr/bin/env bash
# Builds Autoplay Repair and the stand-ins in stubs/ for what Windows would have, imports the
# registry that Windows ships with (stubs/registry.reg) when Mono's registry lacks it, and starts
# the program from its own folder, as its code expects.
set -e
root=$(cd "$(dirname "$0")" && pwd)
app=$root/src/bin/Debug/net48
tools=$root/stubs/bin
build() { out=$(dotnet build -nologo -v q "$@" 2>&1) || { echo "$out" >&2; exit 1; }; }
build "$root/src"
build "$root/stubs/WindowsPrograms" -o "$tools"
gcc -shared -fPIC -o "$app/libshell32.so" "$root/stubs/shell32.c" -lgdiplus
for name in libUser32.so libuser32.so libkernel32.so; do ln -sf libshell32.so "$app/$name"; done
for name in notepad.exe explorer.exe; do cp "$tools/regedit.exe" "$tools/$name"; done
cp "$tools/regedit.exe" "$app/Updater.exe"
chmod +x "$tools"/*.exe "$app/Updater.exe"
export PATH="$tools:$PATH" MONO_IOMAP=all FONTCONFIG_FILE="$root/stubs/fonts.conf"
if ! find "${MONO_REGISTRY_PATH:-/etc/mono/registry}" -ipath '*/autoplayhandlers/eventhandlers' | grep -q . ||
   ! find "$HOME/.mono/registry" -ipath '*/policies/explorer' | grep -q .; then
  mono "$tools/regedit.exe" /s "$root/stubs/registry.reg"
fi 2>/dev/null
cd "$app"
exec mono AutoplayRepair.exe
