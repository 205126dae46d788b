#!/usr/bin/env bash
# Stand-in for the base firmware image (My.Resources.RP2040_GB), which is built elsewhere and can't be had here.
# Writes a blank RP2040 UF2 image to $1: 4096 blocks of 512 bytes, each a UF2 header
# (flags 0x00002000: family id given; target 0x10000000 + 256 x block number; 256 payload bytes;
# family id 0xE48BFF56), 476 data bytes of zero and the end magic.
set -eu
out=$1
count=4096
# le32 VAR N: VAR gets N as four little-endian bytes, in printf escapes.
le32() { printf -v "$1" '\\x%02x\\x%02x\\x%02x\\x%02x' $(($2 & 255)) $(($2 >> 8 & 255)) $(($2 >> 16 & 255)) $(($2 >> 24 & 255)); }
le32 magic0 0x0A324655; le32 magic1 0x9E5D5157; le32 flags 0x00002000; le32 size 256
le32 total $count; le32 family 0xE48BFF56; le32 magicend 0x0AB16F30
printf -v zeros '\\x00%.0s' {1..476}
mkdir -p "$(dirname "$out")"
for ((n = 0; n < count; n++)); do
  le32 address $((0x10000000 + 256 * n)); le32 number $n
  printf "$magic0$magic1$flags$address$size$number$total$family$zeros$magicend"
done > "$out.tmp"
mv "$out.tmp" "$out"
