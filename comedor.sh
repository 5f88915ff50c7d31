#!/usr/bin/env bash
# Prepara esta maquina para el kiosco y lo arranca o lo prueba.
#   bash comedor.sh instalar   instala con apt-get lo que falte (Mono, PostgreSQL, ODBC, CUPS, Xvfb)
#   bash comedor.sh iniciar    levanta base, impresora y pantalla, compila y arranca el programa
#   bash comedor.sh probar     levanta lo mismo, compila y corre las pruebas
set -euo pipefail
raiz=$(cd "$(dirname "$0")" && pwd)
paquetes="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil xvfb openbox
  x11-utils xdotool postgresql unixodbc odbc-postgresql cups printer-driver-cups-pdf poppler-utils"

instalar() {
    local faltan=""
    for p in $paquetes; do dpkg -s "$p" >/dev/null 2>&1 || faltan="$faltan $p"; done
    if [ -n "$faltan" ]; then
        apt-get update -qq
        DEBIAN_FRONTEND=noninteractive apt-get install -y -q $faltan >/dev/null
    fi
}

# PostgreSQL en localhost:5432 con el rol y la base del info.cfg por defecto.
base_de_datos() {
    local version
    version=$(ls /etc/postgresql | sort -n | tail -1)
    pg_ctlcluster "$version" main start 2>/dev/null || true
    until pg_isready -q -h localhost -p 5432; do sleep 1; done
    su postgres -c "psql -qtAc \"SELECT 1 FROM pg_roles WHERE rolname='sysdba'\"" | grep -q 1 ||
        su postgres -c "psql -qc \"CREATE ROLE sysdba LOGIN CREATEDB PASSWORD 'masterkey'\""
    if ! su postgres -c "psql -qtAc \"SELECT 1 FROM pg_database WHERE datname='cronos'\"" | grep -q 1; then
        su postgres -c "createdb -O sysdba cronos"
        PGPASSWORD=masterkey psql -q -v ON_ERROR_STOP=1 -h localhost -U sysdba -d cronos \
            -f "$raiz/src/esquema.sql" -f "$raiz/stubs/datos_inicio.sql"
    fi
}

# La impresora de tickets: cups-pdf deja cada ticket como PDF en ~/PDF.
impresora() {
    pgrep -x cupsd >/dev/null || cupsd
    until lpstat -r >/dev/null 2>&1; do sleep 1; done
    lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E
    lpoptions -d PDF >/dev/null
}

# Una pantalla con administrador de ventanas: sin el, Mono no activa formPrincipal.
pantalla() {
    if [ -z "${DISPLAY:-}" ] || ! xdpyinfo >/dev/null 2>&1; then
        export DISPLAY=:99
        pgrep -f "Xvfb :99" >/dev/null || { Xvfb :99 -screen 0 1600x1000x24 >/dev/null 2>&1 & }
        until xdpyinfo >/dev/null 2>&1; do sleep 1; done
    fi
    pgrep -x openbox >/dev/null || { openbox >/dev/null 2>&1 & }
}

export MONO_IOMAP=all LANG=en_GB.UTF-8
case "${1:-}" in
    instalar) instalar ;;
    iniciar)
        instalar; base_de_datos; impresora; pantalla
        dotnet build -nologo -v q "$raiz/src/ComedorVirtual.vbproj"
        echo "DISPLAY=$DISPLAY"
        exec mono "$raiz/src/bin/Debug/net48/ComedorVirtual.exe" ;;
    probar)
        instalar; base_de_datos; impresora; pantalla
        dotnet test "$raiz/tests/ComedorVirtual.Tests.vbproj" ;;
    *) echo "uso: bash comedor.sh instalar|iniciar|probar" >&2; exit 2 ;;
esac
