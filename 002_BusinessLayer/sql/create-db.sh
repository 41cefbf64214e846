#!/bin/bash
# (Re)creates the local PostgreSQL database otp, owned by role otp (password otp), from schema.sql.
# Run as root, with PostgreSQL started.
set -e
su postgres -c "psql -q -c 'DROP DATABASE IF EXISTS otp' -c 'DROP ROLE IF EXISTS otp' -c \"CREATE ROLE otp LOGIN PASSWORD 'otp'\" -c 'CREATE DATABASE otp OWNER otp'"
PGPASSWORD=otp psql -q -h localhost -U otp -d otp -v ON_ERROR_STOP=1 -f "$(dirname "$0")/schema.sql"
