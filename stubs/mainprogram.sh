#!/bin/sh
# Stand-in for the main program (the care-management application), which cannot be had here.
# The updater starts it again after an update or on quit; this script only records that it was
# started and with which arguments: one line per start in mainprogram.started beside it.
printf '%s\n' "$*" >> "$(dirname "$0")/mainprogram.started"
