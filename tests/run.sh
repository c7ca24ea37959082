#!/usr/bin/env bash
# ビルドとテストを一度に行う: bash tests/run.sh
# テストはゲージの代役(stubs/)と擬似端末(socat)を自分で起動し、Mono の SerialPort が
# 擬似端末を開けるように stubs/ptyshim.c を LD_PRELOAD する。
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build TGDView.sln -v q -nologo
mkdir -p stubs/bin
gcc -shared -fPIC -o stubs/bin/ptyshim.so stubs/ptyshim.c -ldl
cd tests/bin/Debug/net48
# オートセーブファイルは起動した exe の隣に書かれるので、ランナーをここに写して使う
cp -r "${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.22.0/tools/." runner/
MONO_IOMAP=all LANG=C xvfb-run -a env LD_PRELOAD="$PWD/../../../../stubs/bin/ptyshim.so" \
  mono runner/nunit3-console.exe TGDView.Tests.dll --inprocess --noresult "$@"
