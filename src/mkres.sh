#!/usr/bin/env bash
# Makes the compiled pages' string resource (Win32 resource 101, type RCDATA) from res/*.txt.
# A file res/<page>.<offset>.<size>.txt is that page's chunk at <offset>, padded with blanks to <size>.
set -e
cd "$(dirname "$0")"
out=$1; data=$out.data; end=0
for f in res/*.txt; do IFS=. read -r _ off size _ <<< "${f#res/}"; end=$(( off + size > end ? off + size : end )); done
head -c "$end" /dev/zero | tr '\0' ' ' > "$data"
for f in res/*.txt; do
  IFS=. read -r _ off size _ <<< "${f#res/}"
  [ "$(wc -c < "$f")" -le "$size" ] || { echo "$f: longer than $size bytes" >&2; exit 1; }
  dd if="$f" of="$data" bs=1 seek="$off" conv=notrunc status=none
done
le32() { printf "\\x$(printf %02x $(($1 & 255)))\\x$(printf %02x $(($1 >> 8 & 255)))\\x$(printf %02x $(($1 >> 16 & 255)))\\x$(printf %02x $(($1 >> 24 & 255)))"; }
{
  printf '\x00\x00\x00\x00\x20\x00\x00\x00\xff\xff\x00\x00\xff\xff\x00\x00'; head -c 16 /dev/zero
  le32 "$end"; le32 32; printf '\xff\xff\x0a\x00\xff\xff\x65\x00'; le32 0; printf '\x30\x00\x00\x00'; le32 0; le32 0
  cat "$data"; head -c $(( (4 - end % 4) % 4 )) /dev/zero
} > "$out"
rm "$data"
