#!/bin/bash
# SK0407 起動：必要なパッケージの導入、ビルド、見本データベースの作成、Mono で実行（画面が無い時は Xvfb）
set -e
cd "$(dirname "$0")"
command -v mono >/dev/null && command -v xvfb-run >/dev/null && command -v sqlite3 >/dev/null && fc-list :lang=ja 2>/dev/null | grep -q . || {
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel libmono-system-windows-forms4.0-cil \
    libmono-sqlite4.0-cil libsqlite3-0 sqlite3 xvfb xauth fonts-ipafont-gothic >/dev/null
}
dotnet build src/SK0407.vbproj -c Release -v q -nologo
cd src/bin/Release/net48
[ -f SK0407.db ] || cat ../../../DB/SK0407.sql ../../../../stubs/OracleClient/sample_data.sql | sqlite3 SK0407.db
export MONO_IOMAP=all
if [ -n "$DISPLAY" ]; then exec mono SK0407.exe; else exec xvfb-run -a -s "-screen 0 1280x800x24" mono SK0407.exe; fi
