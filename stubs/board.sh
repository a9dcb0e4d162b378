#!/usr/bin/env bash
# Starts the stand-in board (stubs/board) behind a pty made by socat, linked as 04d8-<product id>
# in the folder that the HID replacement reads (FCX_HID_DIR, else fcx-hid in the temp folder).
# socat removes the link when it ends (Ctrl+C or SIGTERM).
# usage: stubs/board.sh HF|VHF|2CH|FC4|FC5 [frequencyHz] [signal] [adcSample]
here=$(cd "$(dirname "$0")" && pwd)
dir=${FCX_HID_DIR:-${TMPDIR:-/tmp}/fcx-hid}
case "$1" in
  HF) pid=fe03;; VHF) pid=fe04;; 2CH) pid=fe06;; FC4) pid=fe0e;; FC5) pid=fe0f;;
  *) echo "usage: $0 HF|VHF|2CH|FC4|FC5 [frequencyHz] [signal] [adcSample]" >&2; exit 2;;
esac
mkdir -p "$dir"
exec socat PTY,link="$dir/04d8-$pid",rawer EXEC:"mono $here/board/bin/Debug/net48/board.exe $*"
