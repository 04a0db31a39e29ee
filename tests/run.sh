#!/bin/bash
# SK0407 テスト：必要なパッケージの導入、ビルド、見本データベースの作成、xunit 実行（Mono + Xvfb）
set -e
cd "$(dirname "$0")/.."
command -v mono >/dev/null && command -v xvfb-run >/dev/null && command -v sqlite3 >/dev/null || {
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-devel libmono-system-windows-forms4.0-cil \
    libmono-sqlite4.0-cil libsqlite3-0 sqlite3 xvfb xauth >/dev/null
}
dotnet build tests/SK0407.Tests/SK0407.Tests.vbproj -c Release -v q -nologo
OUT=tests/SK0407.Tests/bin/Release/net48
rm -f $OUT/SK0407.db && cat src/DB/SK0407.sql stubs/OracleClient/sample_data.sql | sqlite3 $OUT/SK0407.db
export MONO_IOMAP=all
xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe $OUT/SK0407.Tests.dll -noshadow -parallel none
