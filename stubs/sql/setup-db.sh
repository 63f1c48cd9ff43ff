#!/usr/bin/env bash
# Creates the role and database that stubs/sample/host.settings names on the local PostgreSQL
# (stand-in for the host's SQL Server) and loads the SQL Server stand-in functions, the schema
# and the sample rows. Run as root with PostgreSQL started.
set -euo pipefail
here=$(cd "$(dirname "$0")" && pwd)
runuser -u postgres -- psql -q -v ON_ERROR_STOP=1 -c "do \$\$ begin if not exists (select from pg_roles where rolname = 'beschriften') then create role beschriften login password 'beschriften'; end if; end \$\$;"
if ! runuser -u postgres -- psql -tAc "select 1 from pg_database where datname = 'beschriften'" | grep -q 1; then
    runuser -u postgres -- createdb -O beschriften beschriften
fi
for f in "$here/sqlserver_compat.sql" "$here/../../src/Schema/schema.sql" "$here/../sample/sample_data.sql"; do
    PGOPTIONS="-c client_min_messages=warning" PGPASSWORD=beschriften psql -h localhost -U beschriften -d beschriften -q -v ON_ERROR_STOP=1 -f "$f"
done
