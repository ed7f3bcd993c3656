#!/usr/bin/env bash
# STAND-IN: what the SupplyLogic installer leaves in the registry, which can't be had here. The
# program's setters open these keys and never create them. Mono keeps the registry in folders (one
# a key, names in lower case): LocalMachine under /etc/mono/registry (or MONO_REGISTRY_PATH where
# that is set), CurrentUser under ~/.mono/registry. This makes the four keys, empty; the program's
# defaults fill in the values.
set -e
lm=${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software
cu=$HOME/.mono/registry/CurrentUser/software
mkdir -p "$lm/wow6432node/seltavo" "$lm/seltavo" \
  "$cu/classes/virtualstore/machine/software/wow6432node/seltavo" \
  "$cu/vb and vba program settings/seltavo/slupdate"
