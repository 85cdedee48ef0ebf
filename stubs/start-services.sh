#!/usr/bin/env bash
# Starts the stand-in services the program and the tests need (each is named in README.md).
# Source it (". stubs/start-services.sh") so that the settings it exports stay in the shell.
OBTAZA_ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
export OBTAZA_ROOT

# MAPI32.DLL stand-in: writes each mail it is handed to a file in $MAPI_OUTBOX.
[ -f "$OBTAZA_ROOT/stubs/Mapi/libMAPI32.DLL.so" ] || gcc -shared -fPIC -O2 -o "$OBTAZA_ROOT/stubs/Mapi/libMAPI32.DLL.so" "$OBTAZA_ROOT/stubs/Mapi/mapi32.c"
export LD_LIBRARY_PATH="$OBTAZA_ROOT/stubs/Mapi${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export MAPI_OUTBOX="${MAPI_OUTBOX:-/tmp/mapi-outbox}"

# SMTP: Debian's aiosmtpd on 127.0.0.1, keeping each mail in the Maildir $SMTP_MAILBOX.
export SMTP_PORT="${SMTP_PORT:-8025}" SMTP_MAILBOX="${SMTP_MAILBOX:-/tmp/obtaza-mailbox}"
if ! (exec 3<>"/dev/tcp/127.0.0.1/$SMTP_PORT") 2>/dev/null; then
  /usr/bin/python3 -m aiosmtpd -n -l "127.0.0.1:$SMTP_PORT" -c aiosmtpd.handlers.Mailbox "$SMTP_MAILBOX" >/tmp/obtaza-smtp.log 2>&1 &
  sleep 1
fi

# Sage 50 company data: a private PostgreSQL reached through psqlODBC as "Sage Line 50 v28".
sage_env="$("$OBTAZA_ROOT/stubs/Sage/start-company.sh")"
eval "$sage_env"

# SQL Server for the VB libraries: stubs/SqlServer (TDS 7.4 over SQLite), database made anew from 019's scripts.
export SQLSERVER_PORT="${SQLSERVER_PORT:-14330}" SQLSERVER_DB="${SQLSERVER_DB:-/tmp/obtaza-security.db}"
if ! (exec 3<>"/dev/tcp/127.0.0.1/$SQLSERVER_PORT") 2>/dev/null; then
  rm -f "$SQLSERVER_DB" "$SQLSERVER_DB-wal" "$SQLSERVER_DB-shm"
  mono "$OBTAZA_ROOT/stubs/SqlServer/bin/Debug/SqlServer.exe" --port "$SQLSERVER_PORT" --db "$SQLSERVER_DB" >/tmp/obtaza-sqlserver.log 2>&1 &
  for i in $(seq 1 50); do (exec 3<>"/dev/tcp/127.0.0.1/$SQLSERVER_PORT") 2>/dev/null && break; sleep 0.2; done
fi
export OBTAZA_SECURITY_CONNECTION="Data Source=127.0.0.1,$SQLSERVER_PORT;Initial Catalog=ObtazaSecurity;User ID=sa;Password=stand-in;"

# Windows programs the add-on starts (EXCEL.EXE, explorer.exe, opening a file or page): stand-in
# scripts that record what they were asked to open in $OBTAZA_OPENED.
export PATH="$OBTAZA_ROOT/stubs/Programs:$PATH" OBTAZA_OPENED="${OBTAZA_OPENED:-/tmp/obtaza-opened.log}"

# Printing: CUPS with its PDF printer as the default, for the print previews (Mono's want a printer).
if command -v cupsd >/dev/null; then
  lpstat -r 2>/dev/null | grep -q "is running" || { /usr/sbin/cupsd; sleep 1; }
  lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd -E 2>/dev/null
  lpadmin -d PDF
fi
