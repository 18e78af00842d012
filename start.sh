#!/bin/sh
# Starts the program as on a Japanese Windows: Shift_JIS locale, backslash paths accepted.
# Build it first with: dotnet build src
locale -a | grep -qi '^ja_JP.sjis$' || localedef -f SHIFT_JIS -i ja_JP ja_JP.SJIS 2>/dev/null
export LANG=ja_JP.SJIS LC_ALL=ja_JP.SJIS MONO_IOMAP=all
cd "$(dirname "$0")/src/bin/Debug" && exec mono QUALEDOR.exe "$@"
