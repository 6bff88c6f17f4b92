#!/usr/bin/env bash
# Makes a PDF printer (cups-pdf) the default printer when there is none: Mono's printing, Preview
# included, needs one. Print jobs then write PDFs into ~/PDF/. Used by start.sh and tests/run.
if ! lpstat -d 2>/dev/null | grep -q "destination:"; then
  pgrep -x cupsd >/dev/null || cupsd || true
  for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.5; done
  lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null \
    && lpadmin -d PDF 2>/dev/null \
    || echo "note: no PDF printer could be set up (cups, printer-driver-cups-pdf); printing fails" >&2
fi
