#!/bin/bash
# Stand-in for the desktop processing program: takes the queued events (sisEventos) and marks them done by taking
# them off the queue, as the pages read any row there as processing under way. Started by FuncoesWeb.ShellCronos.
cd "$(dirname "$0")/.."
. "${SETTINGS:-./settings.env}"
PGPASSWORD=$DB_PASSWORD psql -h 127.0.0.1 -p "$DB_PORT" -U "$DB_USER" -d "$DB_NAME" -X -q -c "DELETE FROM sisEventos"
