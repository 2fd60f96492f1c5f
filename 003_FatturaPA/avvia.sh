#!/bin/bash
# Starts FatturaPA under Mono, as an installer and a desktop icon would:
# - builds 003 (and GallaLor, ScannerZallaFen and ElvaRo, the programs it starts) when the exe is missing or older
#   than its sources;
# - creates the database where the program looks for it (Mono's CommonApplicationData is
#   /usr/share, so /usr/share/ZallaFen/FatturaPA/Dati.mdb and tmp.mdb) from src/Database/*.sql
#   when missing, and lays the preservation metadata templates (001's ipdvfatture*.txt) beside them; the
#   program's Conversioni brings Dati.mdb to the current release on the first start;
# - installs xdg-utils when missing: the desktop's opener of links and documents;
# - starts the local services (stubs/Servizi) on 127.0.0.1:8765 with a data folder when nothing
#   answers there;
# - starts FatturaPA in Italian (LANG=it_IT.UTF-8) with MONO_IOMAP=all, in xvfb-run when there is no DISPLAY.
# Use: bash 003_FatturaPA/avvia.sh   (SERVIZI_DATI=<folder> to choose the services' data folder)
set -e
QUI="$(cd "$(dirname "$0")" && pwd)"
RADICE="$(dirname "$QUI")"
BIN="$QUI/src/bin/Debug"

costruisci() { # <project folder> <exe>: builds when the exe is missing or older than a source
    if [ ! -f "$1/bin/Debug/$2" ] || [ -n "$(find "$1" -path "$1/bin" -prune -o -path "$1/obj" -prune -o -newer "$1/bin/Debug/$2" \( -name '*.vb' -o -name '*.resx' -o -name '*.vbproj' -o -name '*.config' \) -print -quit)" ]; then
        (cd "$1" && dotnet build -nologo -v q) || exit 1
    fi
}
costruisci "$QUI/src" FatturaPA.exe
for p in 011_GallaLor/src:GallaLor 013_ScannerZallaFen/src:ScannerZallaFen 008_ElvaRo/src:ElvaRo; do
    costruisci "$RADICE/${p%%:*}" "${p##*:}.exe"
    for f in "$RADICE/${p%%:*}"/bin/Debug/*; do
        [ -e "$BIN/$(basename "$f")" ] || cp "$f" "$BIN/"
    done
    cp "$RADICE/${p%%:*}"/bin/Debug/"${p##*:}".exe* "$BIN/"
done

DB=/usr/share/ZallaFen/FatturaPA
SUDO=""
if ! mkdir -p "$DB" 2>/dev/null || [ ! -w "$DB" ]; then SUDO=sudo; $SUDO mkdir -p "$DB"; $SUDO chmod a+rwx "$DB"; fi
[ -f "$DB/Dati.mdb" ] || { sqlite3 "$DB/Dati.mdb" < "$QUI/src/Database/Dati.sql"; chmod a+rw "$DB/Dati.mdb"; }
[ -f "$DB/tmp.mdb" ] || { sqlite3 "$DB/tmp.mdb" < "$QUI/src/Database/Tmp.sql"; chmod a+rw "$DB/tmp.mdb"; }
for t in ipdvfatture.txt ipdvfatturetrib.txt; do [ -f "$DB/$t" ] || cp "$RADICE/001_clsConservazioneDF/src/$t" "$DB/"; done
command -v xdg-open >/dev/null || { [ "$(id -u)" = 0 ] && A="" || A=sudo; $A apt-get update -qq && $A apt-get install -y -qq xdg-utils >/dev/null; }

if ! (exec 3<>/dev/tcp/127.0.0.1/8765) 2>/dev/null; then
    costruisci "$RADICE/stubs/Servizi" Servizi.exe
    DATI="${SERVIZI_DATI:-$HOME/.local/share/FatturaPA-Servizi}"
    mkdir -p "$DATI"
    nohup mono "$RADICE/stubs/Servizi/bin/Debug/Servizi.exe" "$DATI" 8765 > "$DATI/servizi.log" 2>&1 &
    for i in 1 2 3 4 5 6 7 8 9 10; do (exec 3<>/dev/tcp/127.0.0.1/8765) 2>/dev/null && break; sleep 0.5; done
fi

cd "$BIN"
export MONO_IOMAP=all TEMP="${TEMP:-/tmp}" LANG=it_IT.UTF-8
if [ -z "$DISPLAY" ]; then
    exec xvfb-run -a mono FatturaPA.exe "$@"
else
    exec mono FatturaPA.exe "$@"
fi
