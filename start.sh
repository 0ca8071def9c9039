#!/usr/bin/env bash
# Starts a program of the suite as its installer would set it up on this machine.
#   bash start.sh prinoza  [DATA]   PrinoZa (needs a display: DISPLAY, or run under xvfb-run)
#   bash start.sh try      [DATA]   PrinoZa's try harness (001_PrinoZa/tests/Try.vb): the same start, and
#                                   where the licence check logs out, the login continues behind it
#   bash start.sh backup   [DATA]   Backup, the recovery program
#   bash start.sh garrovel [DATA]   GarroVel under mono-service (stop: kill $(cat DATA/garrovel.lock))
#   bash start.sh server   [DATA]   the SQLitening stand-in server for network mode (port 47011)
# DATA is the data folder (default ~/prinoza-data): settings.ini and the database live there.
# The vendor-site stand-in is started on 127.0.0.1:8765 when nothing listens there yet.
set -eu
cd "$(dirname "$0")"
prog=${1:?prinoza, backup, garrovel or server}
data=$(realpath -m "${2:-$HOME/prinoza-data}")
export MONO_IOMAP=all MONO_REGISTRY_PATH="$data/registry"
case ${LANG:-C} in C|C.*|POSIX) export LANG=en_AU.UTF-8 ;; esac   # the program's own locale (currency, dates)
mkdir -p "$data"
[ -f "$data/settings.ini" ] || cp 001_PrinoZa/data/* "$data/"
mkdir -p "$HOME/Desktop"   # the DSS and OASIS files are saved to the desktop
mkdir -p "$data/database/backup"   # the installer's database folder: Sync mode's first run downloads into it
# The installer's registry values: both programs read the data folder from HKLM (Mono keeps it in files).
for k in csmflex obriro; do
  mkdir -p "$MONO_REGISTRY_PATH/LocalMachine/software/$k"
  printf '<values><value name="DatabasePath" type="string">%s</value></values>\n' "$data" \
    > "$MONO_REGISTRY_PATH/LocalMachine/software/$k/values.xml"
done
# What Windows keeps in its registry and the registration code reads.
mkdir -p "$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/windows nt/currentversion"
printf '<values><value name="RegisteredOwner" type="string">%s</value></values>\n' "$(id -un)" \
  > "$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/windows nt/currentversion/values.xml"
# The vendor's site is the stand-in on this machine.
sed -i 's|^MainSite=;;|MainSite=http://127.0.0.1:8765/;;|' "$data/settings.ini"
if ! (exec 3<>/dev/tcp/127.0.0.1/8765) 2>/dev/null; then
  nohup python3 stubs/VendorSite/vendorsite.py 8765 "$data/site" >"$data/vendorsite.log" 2>&1 &
fi
# The update site (GarroVel, PrinoZa's Update Now) is the stand-in on 127.0.0.1:8766 (garrovel starts it).
grep -q '^UpdSite=' "$data/settings.ini" || printf 'UpdSite=http://127.0.0.1:8766/;;\r\n' >> "$data/settings.ini"
case $prog in
  prinoza)  dotnet build -v q -nologo 001_PrinoZa/src/PrinoZa.vbproj >/dev/null
            exec mono 001_PrinoZa/src/bin/Debug/net48/PrinoZa.exe ;;
  try)      dotnet build -v q -nologo 001_PrinoZa/tests/PrinoZa.Tests.vbproj >/dev/null
            exec mono 001_PrinoZa/tests/bin/Debug/net48/PrinoZa.Tests.exe ;;
  backup)   dotnet build -v q -nologo 003_Backup/src/Backup.vbproj >/dev/null
            exec mono 003_Backup/src/bin/Debug/net48/Backup.exe ;;
  garrovel) dotnet build -v q -nologo 002_GarroVel/src/GarroVel.csproj >/dev/null
            mkdir -p "$data/updates"
            (exec 3<>/dev/tcp/127.0.0.1/8766) 2>/dev/null ||
              nohup python3 stubs/UpdateSite/update_site.py "$data/updates" 8766 >"$data/updatesite.log" 2>&1 &
            exec mono-service -l:"$data/garrovel.lock" 002_GarroVel/src/bin/Debug/net48/GarroVel.exe ;;
  server)   make -s -C stubs/SQLitening
            exec stubs/SQLitening/sqlitening-server --port 47011 --dir "$data/server" ;;
  *) echo "unknown program: $prog"; exit 2 ;;
esac
