#!/usr/bin/env bash
# Stand-in for Acrobat Distiller's watched folders, which can't be had here: each .ps that appears
# in the PostScript folder becomes a PDF of the same base name in the PDF folder, made by
# Ghostscript's ps2pdf (Debian), and the .ps goes. The PDF is named <base>.PDF, the name the
# programs look for (Windows ignores the case that Linux does not).
#   distiller.sh <PSDir> <PDFDir>        with DistillerInOutDirs True: <PSDir>/in <PDFDir>/out
set -u
ein=${1:?PSDir}; aus=${2:?PDFDir}
mkdir -p "$ein" "$aus"
while true; do
  for ps in "$ein"/*.ps; do
    [ -e "$ps" ] || continue
    base=$(basename "$ps" .ps)
    if ps2pdf "$ps" "$aus/$base.tmp" 2>/dev/null; then
      mv "$aus/$base.tmp" "$aus/$base.PDF"
    fi
    rm -f "$ps"
  done
  sleep 1
done
