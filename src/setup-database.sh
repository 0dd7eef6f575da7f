#!/bin/bash
# Creates the role and database "pos" (password "pos") on this machine's PostgreSQL, as its
# superuser, and applies schema.sql to it. Run as root; running it again changes nothing.
set -euo pipefail
su postgres -c "psql -q -v ON_ERROR_STOP=1" <<'SQL'
SELECT 'CREATE ROLE pos LOGIN PASSWORD ''pos''' WHERE NOT EXISTS (SELECT FROM pg_roles WHERE rolname = 'pos')\gexec
SELECT 'CREATE DATABASE pos OWNER pos' WHERE NOT EXISTS (SELECT FROM pg_database WHERE datname = 'pos')\gexec
SQL
PGPASSWORD=pos PGOPTIONS="-c client_min_messages=warning" psql -q -v ON_ERROR_STOP=1 -h localhost -U pos -d pos -f "$(dirname "$0")/schema.sql"
