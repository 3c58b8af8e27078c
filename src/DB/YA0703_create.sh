#!/usr/bin/env bash
# YA0703 のデータベース ya0703 (利用者 ya0703) を作り直し、定義とマスター初期データを入れる。root で実行。
set -euo pipefail
cd "$(dirname "$0")"
pg() { su postgres -c "cd /tmp && $1"; }
pg "psql -q -tc \"SELECT 1 FROM pg_roles WHERE rolname = 'ya0703'\"" | grep -q 1 \
  || pg "psql -q -c \"CREATE USER ya0703 PASSWORD 'ya0703'\""
pg "psql -q -c 'DROP DATABASE IF EXISTS ya0703'"
pg "createdb -O ya0703 ya0703"
PGPASSWORD=ya0703 psql -h localhost -U ya0703 -d ya0703 -v ON_ERROR_STOP=1 -q \
  -f YA0703_schema.sql -f YA0703_master.sql 2>&1 | grep -v NOTICE || true
