#!/usr/bin/env bash
# Starts the program against stand-ins: the maker's update server and installer can't be had here.
# Builds the program and the InstallUpdate.exe stand-in, lays out a folder as the update server's
# addresses and serves it on 127.0.0.1 with python3's http.server, points the program's settings at
# it, and runs the program under Mono on the desktop in $DISPLAY. The server stops when it ends.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
port=${PORT:-8765}
app="$root/001_MODSPAGINASWEB/src/bin/Debug/net48"
dotnet build "$root/001_MODSPAGINASWEB/src/MODSPAGINASWEB.vbproj" -nologo -v q
dotnet build "$root/stubs/InstallUpdate/InstallUpdate.csproj" -nologo -v q

server=$(mktemp -d)
updates="$server/programas-nuevos/updates"
mkdir -p "$updates/MODSPAGINASWEB" "$updates/instalador"
printf '1.1.0.0' > "$updates/MODSPAGINASWEB/last_version.txt"
python3 -m zipfile -c "$updates/MODSPAGINASWEB/update.zip" "$app/MODSPAGINASWEB.exe"
printf '2' > "$updates/instalador/last_version.txt"
cp "$root/stubs/InstallUpdate/bin/Debug/net48/InstallUpdate.exe" "$updates/instalador/"

sed -i "s#https://updates.example/#http://127.0.0.1:$port/#" "$app/MODSPAGINASWEB.exe.config"
printf '1' > "$app/InstallUpdate.exe.txt"

python3 -m http.server --bind 127.0.0.1 --directory "$server" "$port" >/dev/null 2>&1 &
trap 'kill $!; rm -rf "$server"' EXIT
for _ in $(seq 50); do (: > "/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.1; done
cd "$app" && MONO_IOMAP=all mono MODSPAGINASWEB.exe
