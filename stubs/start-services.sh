#!/usr/bin/env bash
# Starts the stand-in services the program and the tests need (each is named in README.md).
# Source it (". stubs/start-services.sh") so that the settings it exports stay in the shell.
OBTAZA_ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
export OBTAZA_ROOT
