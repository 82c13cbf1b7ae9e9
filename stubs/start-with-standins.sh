#!/usr/bin/env bash
# Starts the program against the stand-ins (README, "Stand-ins"): builds the program and the
# stand-ins, starts the stand-ins on 127.0.0.1 (one process, every stand-in's arguments below),
# writes ServerBaseUrl into the program's user.config (its other settings are kept), puts stubs/
# first on PATH (explorer.exe) with BROWSER=stubs/browser behind xdg-open, and starts the program.
# Needs a display (DISPLAY). Arguments are handed to the program. BACKEND_PORT overrides 5080.
# The YouTube Data API stand-in listens on YOUTUBE_PORT (5090) and the program is sent there by
# YOUTUBE_API_URL; YOUTUBE_CLIENT_ID, when given, is written into user.config as YouTubeClientId.
set -euo pipefail
cd "$(dirname "$0")/.."
root=$PWD
backend_port=${BACKEND_PORT:-5080}
# The backend stand-in keeps its accounts, tokens and XP here, so that a restart keeps the session.
state_dir=${XDG_DATA_HOME:-$HOME/.local/share}/WotStreamPlus-standins
mkdir -p "$state_dir"
standin_args=(--backend-port "$backend_port" --backend-state "$state_dir/backend.json")
# OBS Studio: Settings host 127.0.0.1, port 4455 (or OBS_PORT), password x (or OBS_PASSWORD).
standin_args+=(--obs-port "${OBS_PORT:-4455}" --obs-password "${OBS_PASSWORD:-x}" --obs-media)
# YouTube: one live broadcast of the signed-in channel with its chat (README, "Stand-ins").
youtube_port=${YOUTUBE_PORT:-5090}
standin_args+=(--youtube-port "$youtube_port" --youtube-video wsLiveVideo1 --youtube-chat wsLiveChat1
               --youtube-likes 42 --youtube-viewers 17 --youtube-poll-ms 2000)

dotnet build src -nologo -v q
dotnet build stubs/StandIns -nologo -v q
dotnet build stubs/YouTubeSignIn -nologo -v q

log=$(mktemp)
dotnet stubs/StandIns/bin/Debug/net10.0/StandIns.dll "${standin_args[@]}" > >(tee "$log") 2>&1 &
standins=$!
trap 'kill "$standins" 2>/dev/null; rm -f "$log"' EXIT
until grep -qx ready "$log"; do
  kill -0 "$standins" 2>/dev/null || { echo "the stand-ins did not start" >&2; exit 1; }
  sleep 0.2
done

# Mono keeps the settings in <XDG data>/WotStreamPlus/WotStreamPlus.exe_Url_<SHA-1 of the exe's
# file URL>/user.config.
exe=$root/src/bin/Debug/net48/WotStreamPlus.exe
hash=$(printf 'file://%s' "${exe// /%20}" | sha1sum | cut -d' ' -f1)
dir=${XDG_DATA_HOME:-$HOME/.local/share}/WotStreamPlus/WotStreamPlus.exe_Url_$hash
config=$dir/user.config
mkdir -p "$dir"
if [ ! -f "$config" ]; then
  cat > "$config" <<'XML'
<?xml version="1.0" encoding="utf-8"?>
<configuration>
  <configSections>
    <sectionGroup name="userSettings" type="System.Configuration.UserSettingsGroup, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089">
      <section name="WotStreamPlus.My.MySettings" type="System.Configuration.ClientSettingsSection, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" requirePermission="false" />
    </sectionGroup>
  </configSections>
  <userSettings><WotStreamPlus.My.MySettings>
</WotStreamPlus.My.MySettings></userSettings>
</configuration>
XML
fi
write_setting() { # $1 = name, $2 = value
  local setting="  <setting name=\"$1\" serializeAs=\"String\">\n    <value>$2</value>\n  </setting>"
  if grep -q "<setting name=\"$1\"" "$config"; then
    sed -i "/<setting name=\"$1\"/,/<\/setting>/c\\$setting" "$config"
  else
    sed -i "s#</WotStreamPlus.My.MySettings>#$setting\n</WotStreamPlus.My.MySettings>#" "$config"
  fi
}
write_setting ServerBaseUrl "http://127.0.0.1:$backend_port"
echo "ServerBaseUrl http://127.0.0.1:$backend_port written to $config"

if [ -n "${YOUTUBE_CLIENT_ID:-}" ]; then
  write_setting YouTubeClientId "$YOUTUBE_CLIENT_ID"
  echo "YouTubeClientId $YOUTUBE_CLIENT_ID written to $config"
fi

export PATH="$root/stubs:$PATH" BROWSER="$root/stubs/browser" MONO_IOMAP=all
export YOUTUBE_API_URL="http://127.0.0.1:$youtube_port/youtube/v3/"
mono "$exe" "$@"
