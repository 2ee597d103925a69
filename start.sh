#!/usr/bin/env bash
# Starts SeldaNor on this (non-Windows) host with Mono.
#   bash start.sh [drive-folder]      (drive-folder defaults to ~/SeldaNorDrive)
# Builds SeldaNor and the stand-in programs in stubs/ when their sources changed, lays out the
# stand-in drive (a folder laid out like C:\) with the stand-in programs in it, sets the
# environment Windows would set, and runs SeldaNor.exe, under Xvfb when there is no display.
# The machine registry (HKLM) is kept in the drive's Windows\System32\config unless
# MONO_REGISTRY_PATH is set; HKCU stays in ~/.mono/registry.
set -euo pipefail
root="$(cd "$(dirname "$0")" && pwd)"
mkdir -p "${1:-$HOME/SeldaNorDrive}"
drive="$(cd "${1:-$HOME/SeldaNorDrive}" && pwd)"
programs="cmd schtasks netstat explorer notepad"
exe="$root/src/bin/Debug/net48/SeldaNor.exe"
stamp="$root/src/obj/start.stamp"

if [ ! -f "$exe" ] || [ ! -f "$stamp" ] || [ -n "$(find "$root/src" "$root/stubs" -type f -newer "$stamp" -not -path '*/bin/*' -not -path '*/obj/*' | head -1)" ]; then
  dotnet build "$root/src/SeldaNor.vbproj" -nologo -v q
  for p in $programs; do dotnet build "$root/stubs/$p/$p.vbproj" -nologo -v q; done
  touch "$stamp"
fi

user="${USER:-$(id -un)}"
win="$drive/Windows"
profile="$drive/Users/$user"
mkdir -p "$win/System32/drivers/etc" "$win/System32/Tasks" "$win/System32/config" "$drive/ProgramData" \
  "$drive/Program Files" "$profile/AppData/Roaming" "$profile/AppData/Local" "$profile/Desktop" "$drive/\$Recycle.Bin"
# The code writes both "\System32\" and "\system32\"; MONO_IOMAP does not fold letter case.
[ -e "$win/system32" ] || ln -s System32 "$win/system32"
[ -f "$win/System32/drivers/etc/hosts" ] || printf '# localhost name resolution is handled within DNS itself.\r\n#\t127.0.0.1       localhost\r\n#\t::1             localhost\r\n' > "$win/System32/drivers/etc/hosts"
for p in cmd schtasks netstat; do cp "$root/stubs/$p/bin/Debug/net48/$p.exe" "$win/System32/"; done
# explorer.exe and notepad.exe are started by bare name: Mono looks for them on PATH and then
# runs them from the working folder, so they go in the Windows folder, which is both.
cp "$root/stubs/explorer/bin/Debug/net48/explorer.exe" "$root/stubs/notepad/bin/Debug/net48/notepad.exe" "$win/"
cp "$root/stubs/notepad/bin/Debug/net48/notepad.exe" "$win/System32/"
chmod +x "$win"/*.exe "$win"/System32/*.exe

export SystemDrive="$drive" windir="$win" SystemRoot="$win" ALLUSERSPROFILE="$drive/ProgramData" \
  PROGRAMFILES="$drive/Program Files" USERPROFILE="$profile" APPDATA="$profile/AppData/Roaming" \
  LOCALAPPDATA="$profile/AppData/Local" MONO_IOMAP=all PATH="$win/System32:$win:$PATH"
# Windows finds environment variables whatever their case; the code asks for these spellings too.
export WINDIR="$windir" systemroot="$SystemRoot" appdata="$APPDATA" localappdata="$LOCALAPPDATA"
export MONO_REGISTRY_PATH="${MONO_REGISTRY_PATH:-$win/System32/config}"
cd "$win"
if [ -z "${DISPLAY:-}" ]; then
  exec xvfb-run -a mono "$exe"
else
  exec mono "$exe"
fi
