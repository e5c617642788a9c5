#!/usr/bin/env bash
# Lays out the page's literal text as the compiled page reads it: each piece ("@@ offset size"
# line, then its text) padded with spaces to its size at its offset, the rest spaces; then makes
# the Win32 resource (type 101) that ReadStringResource loads.
# Usage: literal.sh TEXT_FILE OUT_DIR
set -euo pipefail
src=$1; out=$2
mkdir -p "$out"
LC_ALL=C awk -v out="$out/literal.txt" '
function flush(   n) {
  if (size == "") return
  n = length(buf)
  if (n > size) { printf "piece at %d is %d bytes, over its size %d\n", off, n, size > "/dev/stderr"; exit 1 }
  if (off < pos) { printf "piece at %d overlaps the one before\n", off > "/dev/stderr"; exit 1 }
  sub(/@@pad/, sprintf("%" (size - n + 5) "s", ""), buf)
  if (length(buf) != size) { printf "piece at %d has no @@pad line\n", off > "/dev/stderr"; exit 1 }
  printf "%" (off - pos) "s%s", "", buf > out
  pos = off + size
}
/^@@ [0-9]+ [0-9]+$/ { flush(); off = $2; size = $3; buf = ""; first = 1; next }
size == "" { next }
{ buf = buf (first ? "" : "\n") $0; first = 0 }
END { flush() }
' "$src"
echo '101 101 "literal.txt"' > "$out/literal.rc"
(cd "$out" && llvm-rc -no-preprocess -fo literal.res literal.rc)
