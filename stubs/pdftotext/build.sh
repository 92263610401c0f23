#!/bin/sh
# Builds libpdftotext.so (stand-in for pdftotext32.dll / pdftotext64.dll) next to this script,
# or into the folder given as $1. Needs gcc, pkg-config and libpoppler-glib-dev.
set -e
dir=$(dirname "$0")
gcc -shared -fPIC -O2 -Wall -o "${1:-$dir}/libpdftotext.so" "$dir/pdftotext.c" $(pkg-config --cflags --libs poppler-glib) -lm
