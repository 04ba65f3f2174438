#!/usr/bin/env bash
# PostgreSQL を起動し、ローカルの paymaster データベースを用意します。
# 新しく作るときは db/schema.sql と初期データ db/masters.sql を読み込みます。
# --reset: データベースを作り直します(テスト用)。
set -e
cd "$(dirname "$0")"
if ! pg_lsclusters -h | grep -q online; then
  pg_ctlcluster "$(pg_lsclusters -h | awk 'NR==1{print $1}')" main start
fi
sql() { su postgres -c "psql -v ON_ERROR_STOP=1 -q $*"; }
sql "-tc \"SELECT 1 FROM pg_roles WHERE rolname='paymaster'\"" | grep -q 1 \
  || sql "-c \"CREATE ROLE paymaster LOGIN PASSWORD 'paymaster'\""
if [ "$1" = "--reset" ]; then sql "-c 'DROP DATABASE IF EXISTS paymaster'"; fi
if ! sql "-tc \"SELECT 1 FROM pg_database WHERE datname='paymaster'\"" | grep -q 1; then
  sql "-c 'CREATE DATABASE paymaster OWNER paymaster'"
  PGPASSWORD=paymaster psql -v ON_ERROR_STOP=1 -q -h 127.0.0.1 -U paymaster -d paymaster -f schema.sql -f masters.sql
fi
