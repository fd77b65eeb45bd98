#!/bin/sh
# Sets up the stand-in database: role and database sk5101 on the local PostgreSQL, then the schema
# and seed data. Run as root or as the postgres user; drops and recreates the database each time.
set -e
cd "$(dirname "$0")"
asuser() { if [ "$(id -un)" = postgres ]; then "$@"; else runuser -u postgres -- "$@"; fi; }
asuser psql -q -v ON_ERROR_STOP=1 -d postgres <<'SQL'
DROP DATABASE IF EXISTS sk5101 WITH (FORCE);
DO $$ BEGIN CREATE ROLE sk5101 LOGIN PASSWORD 'sk5101'; EXCEPTION WHEN duplicate_object THEN NULL; END $$;
CREATE DATABASE sk5101 OWNER sk5101 ENCODING 'UTF8' TEMPLATE template0;
SQL
cat schema.sql seed.sql | PGPASSWORD=sk5101 psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U sk5101 -d sk5101
echo "sk5101 database ready"
