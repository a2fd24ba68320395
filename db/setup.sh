#!/usr/bin/env bash
# Brings MariaDB up on this machine where it is not running, and loads schema.sql into the
# database oecustsmry, reached as user oecustsmry (password oecustsmry) on localhost.
set -e
cd "$(dirname "$0")"
if ! mysqladmin ping >/dev/null 2>&1; then
  service mariadb start >/dev/null
fi
mysql -e "create database if not exists oecustsmry;
  create user if not exists 'oecustsmry'@'localhost' identified by 'oecustsmry';
  grant all on oecustsmry.* to 'oecustsmry'@'localhost';"
mysql oecustsmry < schema.sql
