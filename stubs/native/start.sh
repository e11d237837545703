#!/usr/bin/env bash
# Builds the native stand-in for the Windows DLL entry points (bin/libwin32compat.so) before the
# .NET build; test.sh runs every stubs/*/start.sh first.
exec make -s -C "$(dirname "$0")"
