#!/bin/bash
# Creates the GarroNex database on the local Firebird 3 server and writes config.txt.
#
#   scripts/db-setup.sh [--reset] [OUTDIR]
#
# Run as root on Debian. Installs firebird3.0-server if missing, starts it, creates the database
# file (GARRONEX_DB, default /var/lib/firebird/3.0/data/garronex.fdb) from
# GARRATO.GarroNex.BLL/db/schema.sql (schema version 4) when it is absent or --reset is given,
# and writes config.txt (ConnectionType DataBase, DataBaseType FireBird, FirebirdClient connection
# string to 127.0.0.1 as SYSDBA) into OUTDIR (default <repo>/bin), beside GARRATO.Profile.dll.
# The program's own schema upgrade then brings the database to the version it requires.
set -e

RESET=0
OUTDIR=""
for a in "$@"; do
    case "$a" in
        --reset) RESET=1 ;;
        -h|--help) sed -n '2,12p' "$0"; exit 0 ;;
        *) OUTDIR="$a" ;;
    esac
done

REPO="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
OUTDIR="${OUTDIR:-$REPO/bin}"
mkdir -p "$OUTDIR" && OUTDIR=$(cd "$OUTDIR" && pwd)
SCHEMA="$REPO/GARRATO.GarroNex.BLL/db/schema.sql"
DB="${GARRONEX_DB:-/var/lib/firebird/3.0/data/garronex.fdb}"
PWFILE=/etc/firebird/3.0/SYSDBA.password

if ! dpkg -s firebird3.0-server >/dev/null 2>&1; then
    echo "Installing firebird3.0-server"
    DEBIAN_FRONTEND=noninteractive apt-get install -y firebird3.0-server
fi

service firebird3.0 start >/dev/null 2>&1 || true

ISC_PASSWORD=$(sed -n 's/^ISC_PASSWORD=//p' "$PWFILE" | tr -d '"'"'")
if [ -z "$ISC_PASSWORD" ]; then
    echo "No SYSDBA password in $PWFILE" >&2
    exit 1
fi

isql() { isql-fb -q -user SYSDBA -password "$ISC_PASSWORD" "$@"; }

# wait for the server to listen
for i in $(seq 1 30); do
    (exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null && break
    sleep 1
done

if [ "$RESET" = 1 ] && [ -e "$DB" ]; then
    echo "Dropping $DB"
    echo "DROP DATABASE;" | isql "127.0.0.1:$DB" >/dev/null 2>&1 || rm -f "$DB"
fi

if [ ! -e "$DB" ]; then
    echo "Creating $DB"
    echo "CREATE DATABASE '127.0.0.1:$DB' PAGE_SIZE 16384 DEFAULT CHARACTER SET UTF8;" \
        | isql -bail >/dev/null
    echo "Loading $SCHEMA"
    if ! isql -bail -i "$SCHEMA" "127.0.0.1:$DB"; then
        echo "Loading the schema failed; removing $DB" >&2
        echo "DROP DATABASE;" | isql "127.0.0.1:$DB" >/dev/null 2>&1 || rm -f "$DB"
        exit 1
    fi
else
    echo "Keeping existing $DB (use --reset to recreate it)"
fi

CS="DataSource=127.0.0.1;Port=3050;Database=$DB;User=SYSDBA;Password=$ISC_PASSWORD;Dialect=3;Charset=UTF8;ServerType=0;Pooling=true"
CS_XML=$(printf '%s' "$CS" | sed 's/&/\&amp;/g; s/</\&lt;/g; s/>/\&gt;/g')

mkdir -p "$OUTDIR"
cat > "$OUTDIR/config.txt" <<EOF
<?xml version="1.0" encoding="utf-8"?>
<configuration>
	<ConnectionType>DataBase</ConnectionType>
	<DataBaseType>FireBird</DataBaseType>
	<DataBaseConnectionString>$CS_XML</DataBaseConnectionString>
</configuration>
EOF
echo "Wrote $OUTDIR/config.txt"

# Once the business layer is built beside config.txt, run the program's own schema upgrade
# (AyaBizUtils.UpdateSchema, as the desktop's start does) so the web apps get a current database.
if [ -f "$OUTDIR/GARRATO.GarroNex.BLL.dll" ] && command -v csharp >/dev/null; then
    (cd "$OUTDIR" && MONO_PATH="$OUTDIR" csharp -r:GARRATO.GarroNex.BLL.dll -r:GARRATO.Profile.dll -e '
        GARRATO.GarroNex.BLL.AyaBizUtils.Initialize();
        GARRATO.GarroNex.BLL.AyaBizUtils.Login("admin", "admin");
        if (GARRATO.GarroNex.BLL.AyaBizUtils.SchemaOutdated) GARRATO.GarroNex.BLL.AyaBizUtils.UpdateSchema();
        print("Database schema " + GARRATO.GarroNex.BLL.GlobalX.GetItem().DBSchemaVersion);') \
        || echo "Schema upgrade through the business layer failed (the desktop's start runs it too)" >&2
fi
