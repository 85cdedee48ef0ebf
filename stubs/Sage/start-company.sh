#!/usr/bin/env bash
# Stands in for the Sage 50 Accounts company data: starts a private PostgreSQL (its own folder, a unix
# socket only, no TCP), creates the company database from company.sql once, and prints the settings to
# export. Run it again at any time: it reuses what is there.
#   eval "$(stubs/Sage/start-company.sh)"
# SAGE_COMPANY_DIR picks the folder (default /tmp/obtaza-sage), SAGE_COMPANY_DB the database (company).
set -euo pipefail
here="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
dir="${SAGE_COMPANY_DIR:-/tmp/obtaza-sage}"
db="${SAGE_COMPANY_DB:-company}"
bin=/usr/lib/postgresql/15/bin

# PostgreSQL refuses to run as root, so root runs it as the postgres system user.
as_owner() { if [ "$(id -u)" = 0 ]; then runuser -u postgres -- "$@"; else "$@"; fi; }

mkdir -p "$dir"
if [ "$(id -u)" = 0 ]; then chown postgres:postgres "$dir"; fi
if [ ! -f "$dir/data/PG_VERSION" ]; then
    as_owner "$bin/initdb" -D "$dir/data" -U manager -A trust -E UTF8 --locale=C.UTF-8 >"$dir/initdb.log"
fi
if ! as_owner "$bin/pg_ctl" -D "$dir/data" status >/dev/null 2>&1; then
    as_owner "$bin/pg_ctl" -D "$dir/data" -l "$dir/postgres.log" -w \
        -o "-c listen_addresses='' -k $dir" start >&2
fi
if [ -z "$(as_owner "$bin/psql" -h "$dir" -U manager -d postgres -Atc "select 1 from pg_database where datname = '$db'")" ]; then
    as_owner "$bin/createdb" -h "$dir" -U manager "$db"
    as_owner "$bin/psql" -h "$dir" -U manager -d "$db" -q -v ON_ERROR_STOP=1 -f - <"$here/company.sql" >/dev/null
fi
echo "export PGHOST=$dir PGDATABASE=$db ODBCSYSINI=$here"
