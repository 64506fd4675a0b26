#!/usr/bin/env bash
# Lays out the site that Mono serves: a precompiled, updatable ASP.NET application (DESIGN.md, "Hosting").
# scripts/start.sh and the test harness (tests/Harness.vb) both call it.
#
# Usage: scripts/layout.sh BIN_DIR SITE_DIR [APP_DATA_DIR]
#   BIN_DIR       the App project's output folder (App.dll and its dependencies), e.g. 023_ASP/src/bin/Release/net48
#   SITE_DIR      the folder to lay out; it is emptied first
#   APP_DATA_DIR  the folder web.config names as APP_DATA_FOLDER (default .run/appdata); created when missing
#
# What it lays out:
#   bin/                       every .dll/.pdb of BIN_DIR
#   PrecompiledApp.config      updatable precompiled application
#   bin/<path>.compiled        one per generated class under */src/ASP/ that App.dll holds (not left out by a
#                              <Compile Remove=…/> line of 023_ASP/src/App.vbproj), with an empty marker file at its
#                              virtual path; bin/App_global.asax.compiled for ASP.global_asax
#   markup                     .aspx/.ascx/.master of the pages no compiled generated class serves, at their virtual
#                              paths, with CodeFile= turned into CodeBehind= (Mono then compiles the markup alone) and
#                              ValidateRequestMode= dropped (Mono's System.Web lacks it; web.config turns request
#                              validation off for the whole site)
#   *.ashx                     a one-line WebHandler file per handler class that compiles, at the path its callers use
#   js/, skins/                the scripts, style sheets and images the pages load: from the npm packages of
#                              site/package.json (installed into site/node_modules), site/js and site/skins (the site's
#                              own), stubs/js and stubs/skins (stand-ins), and grey placeholder images
#   web.config                 from site/web.config, @APP_DATA_FOLDER@ replaced
#   App_Data/                  site/App_Data, and base_configuration.bin made from its base_configuration.xml
#   APP_DATA_DIR/<file>        each file of site/AppData (base_params.xml …) the folder does not hold yet
set -euo pipefail

ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
BIN_DIR="${1:?usage: layout.sh BIN_DIR SITE_DIR [APP_DATA_DIR]}"
SITE="${2:?usage: layout.sh BIN_DIR SITE_DIR [APP_DATA_DIR]}"
APPDATA="${3:-$ROOT/.run/appdata}"

[ -f "$BIN_DIR/App.dll" ] || { echo "layout.sh: no App.dll in $BIN_DIR (build 023_ASP/src/App.vbproj first)" >&2; exit 1; }
mkdir -p "$SITE" "$APPDATA"
SITE="$(cd "$SITE" && pwd)"
APPDATA="$(cd "$APPDATA" && pwd)/"
case "$SITE" in /|"$ROOT"|"$HOME") echo "layout.sh: refusing to empty $SITE" >&2; exit 1 ;; esac

find "$SITE" -mindepth 1 -delete
mkdir -p "$SITE/bin" "$SITE/js"
mkdir -p "$SITE/skins/default/images"   # the image folder (placeholders, and the login logo the configuration page writes)
find "$BIN_DIR" -maxdepth 1 -type f \( -name '*.dll' -o -name '*.pdb' \) -exec cp {} "$SITE/bin/" \;
echo '<precompiledApp version="2" updatable="true"/>' > "$SITE/PrecompiledApp.config"

# Files left out of App.dll: the <Compile Remove="…"/> lines of App.vbproj, as paths from the repo root.
removed=()
while IFS= read -r rel; do
  [ -n "$rel" ] && removed+=("$(realpath -m --relative-to="$ROOT" "$ROOT/023_ASP/src/${rel//\\//}")")
done < <(grep -o '<Compile Remove="[^"]*"' "$ROOT/023_ASP/src/App.vbproj" | sed 's/.*Remove="//; s/"$//')

compiled() { # $1 = path from the repo root; true when App.dll compiles it
  local f="$1" r
  [ -f "$ROOT/$f" ] || return 1
  for r in "${removed[@]+"${removed[@]}"}"; do
    # shellcheck disable=SC2053  # a Remove line may hold a wildcard
    [[ "${f,,}" == ${r,,} ]] && return 1
  done
  return 0
}

# Generated classes: the class that sets AppRelativeVirtualPath, and that path.
declare -A served=()
n_gen=0
for f in "$ROOT"/0*/src/ASP/*.vb; do
  rel="${f#"$ROOT"/}"
  [[ "$rel" == 013_* ]] && continue
  compiled "$rel" || continue
  while IFS=$'\t' read -r cls vpath; do
    vpath="${vpath#\~}"
    name="${vpath#/}"; name="${name//\//_}"
    printf '<preserve resultType="3" virtualPath="%s" hash="1" filehash="1" flags="110000" assembly="App" type="ASP.%s"><filedeps><filedep name="%s" /></filedeps></preserve>\n' \
      "$vpath" "$cls" "$vpath" > "$SITE/bin/$name.compiled"
    mkdir -p "$(dirname "$SITE$vpath")"
    : > "$SITE$vpath"
    served["${vpath,,}"]=1
    n_gen=$((n_gen + 1))
  done < <(awk '
    { sub(/\r$/, "") }
    match($0, /^[ \t]*(Public |Partial |Friend )*Class [A-Za-z_][A-Za-z0-9_]*/) { n = split(substr($0, RSTART, RLENGTH), w, /[ \t]+/); cls = w[n] }
    /AppRelativeVirtualPath = "~\// { if (match($0, /"~\/[^"]*"/)) print cls "\t" substr($0, RSTART + 1, RLENGTH - 2) }
  ' "$f")
done

if compiled 023_ASP/src/ASP/global.asax.vb; then
  echo '<preserve resultType="8" virtualPath="/global.asax" hash="1" filehash="1" flags="150000" assembly="App" type="ASP.global_asax"><filedeps><filedep name="/global.asax" /></filedeps></preserve>' \
    > "$SITE/bin/App_global.asax.compiled"
fi

# Markup (source | virtual path). Copied where no compiled generated class serves the path.
n_markup=0
while IFS='|' read -r src vpath; do
  [ -n "$src" ] && [ -f "$ROOT/$src" ] || continue
  [ -n "${served["${vpath,,}"]+x}" ] && continue
  mkdir -p "$(dirname "$SITE$vpath")"
  sed -E '/<%@/ { s/CodeFile=/CodeBehind=/I; s/[[:space:]]+ValidateRequestMode="[^"]*"//I }' "$ROOT/$src" > "$SITE$vpath"
  n_markup=$((n_markup + 1))
done <<'EOF'
001_ASP/src/ASP/licenseStats.aspx|/editor/licensing/licenseStats.aspx
001_ASP/src/editor/licensing/API_IP_Restriction.ascx|/editor/licensing/API_IP_Restriction.ascx
001_ASP/src/licenseCalculationTER.aspx|/editor/licensing/licenseCalculationTER.aspx
001_ASP/src/licenseKey.aspx|/editor/licensing/licenseKey.aspx
001_ASP/src/licenseKeys.aspx|/editor/licensing/licenseKeys.aspx
001_ASP/src/logsPoll.aspx|/editor/licensing/logsPoll.aspx
002_ASP/src/ASP/paramsEditor.aspx|/editor/phone_params/paramsEditor.aspx
003_ASP/src/editor/phone_params/setup.aspx|/editor/phone_params/setup.aspx
003_ASP/src/messages.aspx|/editor/phone_params/messages.aspx
004_groupsaccounts/src/temp_dev/groups_accounts/groups_accounts.aspx|/temp_dev/groups_accounts/groups_accounts.aspx
005_part/src/logs.aspx|/editor/logs/logs.aspx
005_part/src/logsScheme.aspx|/editor/logs/logsScheme.aspx
007_ASP/src/ASP/schemes.aspx|/editor/phone_params/schemes.aspx
007_ASP/src/contacts.aspx|/editor/phone_params/contacts.aspx
007_ASP/src/editor/phone_params/groups.v2.aspx|/editor/phone_params/groups.v2.aspx
008_ASP/src/temp_dev/calculation.aspx|/temp_dev/calculation.aspx
010_ASP/src/statsPolling.ascx|/editor/stats/statsPolling.ascx
012_ASP/src/web/index.aspx|/index.aspx
015_ASP/src/xmlEditor.aspx|/temp_dev/xmlEditor/xmlEditor.aspx
017_part/src/kendoSchemes.aspx|/temp_dev/schemes/kendoSchemes.aspx
018_ASP/src/editor/builder/mp_wizard.master|/editor/builder/mp_wizard.master
018_ASP/src/wizard.aspx|/editor/wizard/wizard.aspx
020_ASP/src/ASP/importexport.aspx|/editor/system/importExport.aspx
020_ASP/src/agents.aspx|/editor/system/agents.aspx
020_ASP/src/editor/system/configuration.aspx|/editor/system/configuration.aspx
020_ASP/src/editor/system/settings.aspx|/editor/system/settings.aspx
020_ASP/src/software.aspx|/editor/system/software.aspx
023_ASP/src/editor/builder/cmd.aspx|/editor/builder/cmd.aspx
023_ASP/src/editor/builder/mp_popup2.master|/editor/builder/mp_popup2.master
023_ASP/src/error.aspx|/editor/builder/error.aspx
EOF

# Handlers (source | class | virtual path): the paths their callers use; check_db_connection has no caller.
n_ashx=0
while IFS='|' read -r src cls vpath; do
  [ -n "$src" ] && compiled "$src" || continue
  mkdir -p "$(dirname "$SITE$vpath")"
  echo "<%@ WebHandler Class=\"$cls\" %>" > "$SITE$vpath"
  n_ashx=$((n_ashx + 1))
done <<'EOF'
006_part/src/getHardCopies.ashx.vb|licenseCalcHardCopies|/handlers/licensing/licenseCalcHardCopies.ashx
006_part/src/licenseCalcDownloadPDF.ashx.vb|licenseCalcDownloadPDF|/handlers/licensing/licenseCalcDownloadPDF.ashx
006_part/src/licenseCalculation.ashx.vb|licenseCalculation|/handlers/licensing/licenseCalculation.ashx
006_part/src/licenseStats.ashx.vb|licenseStats|/handlers/licensing/licenseStats.ashx
009_part/src/getSchemes.ashx.vb|getSchemes|/handlers/schemes/getSchemes.ashx
009_part/src/pollReload.ashx.vb|pollReload|/handlers/schemes/pollReload.ashx
019_part/src/polling.ashx.vb|polling|/handlers/stats/polling.ashx
021_part/src/RemoveCalculation.ashx.vb|removeCalculation|/handlers/removeCalculation.ashx
022_part/src/check_db_connection.ashx.vb|check_db_connection|/handlers/check_db_connection.ashx
EOF

# Static files from npm (site/package.json, installed once into the git-ignored site/node_modules), at the paths the
# pages name: scripts under js/, Kendo's style sheets with the folders they load from under skins/kendo/, jQuery UI's
# theme under skins/default/css/.
NM="$ROOT/site/node_modules"
KENDO="$NM/@progress/kendo-ui"
for f in jquery/dist/jquery.js jquery-ui/dist/jquery-ui.js clipboard/dist/clipboard.min.js tablednd/dist/jquery.tablednd.js \
         @progress/kendo-ui/umd/kendo.all.min.js; do
  [ -f "$NM/$f" ] || { (cd "$ROOT/site" && npm ci --no-audit --no-fund --loglevel=error >&2); break; }
done
mkdir -p "$SITE/skins/kendo" "$SITE/skins/default/css"
cp "$NM/jquery/dist/jquery.js" "$SITE/js/jquery.js"
cp "$NM/jquery-ui/dist/jquery-ui.js" "$SITE/js/jquery-ui.js"
cp "$NM/clipboard/dist/clipboard.min.js" "$SITE/js/jquery.clipboard.js"
cp "$NM/tablednd/dist/jquery.tablednd.js" "$SITE/js/jquery.tablednd.js"
cp "$KENDO/umd/kendo.all.min.js" "$SITE/js/kendo.all.min.js"
cp -r "$KENDO"/css/web/{kendo.common.min.css,kendo.silver.min.css,fonts,Silver,textures} \
      "$KENDO"/css/dataviz/{kendo.dataviz.min.css,kendo.dataviz.default.min.css} "$SITE/skins/kendo/"
cp -r "$NM"/jquery-ui/dist/themes/base/{jquery-ui.css,images} "$SITE/skins/default/css/"

# The site's own scripts and style sheets (site/js, site/skins) and the stand-ins of the outside scripts no registry
# serves (stubs/js, stubs/skins), merged into js/ and skins/.
cp -r "$ROOT/site/js" "$ROOT/site/skins" "$ROOT/stubs/js" "$ROOT/stubs/skins" "$SITE/"

# Placeholder images: a flat grey square for every image name the code uses, of the size its name gives (ico16_… is
# 16 px, 16 px where the name gives none), the help icon of each language and the menu's ico48_<NavItems member>.png;
# LogoBig.jpg stays the configuration page's. One small PNG per size, copied under each name (.gif and .ico included:
# browsers read the content). skins/default/dev/bg_db.png is the settings page's background.
declare -A png=(
  [12]=iVBORw0KGgoAAAANSUhEUgAAAAwAAAAMCAAAAABzHgM7AAAAD0lEQVR42mOYiQQYBhcHADsCVhGRLT6NAAAAAElFTkSuQmCC
  [16]=iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAAAAAA6mKC9AAAAD0lEQVR42mOYiQYYRrYAAE3PmQHGauWJAAAAAElFTkSuQmCC
  [24]=iVBORw0KGgoAAAANSUhEUgAAABgAAAAYCAAAAADFHGIkAAAAE0lEQVR42mOYiQMwjEqMSpAvAQCE9VhQiujtzAAAAABJRU5ErkJggg==
  [32]=iVBORw0KGgoAAAANSUhEUgAAACAAAAAgCAAAAABWESUoAAAAFklEQVR42mOYSQAwjCoYVTCqYKQqAACOEmQf2FoyIAAAAABJRU5ErkJggg==
  [48]=iVBORw0KGgoAAAANSUhEUgAAADAAAAAwCAAAAAByaaZbAAAAIElEQVR42mOYSSJgGNUwqmFUw6iGUQ2jGkY1jGoYWRoAE+lhTF5YZmgAAAAASUVORK5CYII=
)
IMG="$SITE/skins/default/images"
for size in "${!png[@]}"; do echo "${png[$size]}" | base64 -d > "$IMG/.grey$size.png"; done
n_img=0
while IFS= read -r name; do
  size=16
  [[ "$name" =~ ^ico([0-9]+)_ ]] && [ -n "${png[${BASH_REMATCH[1]}]+x}" ] && size="${BASH_REMATCH[1]}"
  cp "$IMG/.grey$size.png" "$IMG/$name"
  n_img=$((n_img + 1))
done < <({ grep -rhoIE --include='*.vb' --include='*.as[cp]x' --include='*.master' "[A-Za-z0-9_]+\.(png|gif|ico)" "$ROOT"/0*/src "$ROOT/lib" "$ROOT/013_AutoprovLibsv2"
           printf '%s\n' ico32_help_1031.png ico32_help_1033.png   # x32.format_help, filled with the language (LCID)
           printf '%s\n' ico16_True.png ico16_False.png   # x16.true_false, filled with a Boolean's ToString (licenceInfo.aspx)
           awk '/Enum NavItems/ { f = 1; next } f && /End Enum/ { exit } f && NF { print "ico48_" $1 ".png" }' "$ROOT/023_ASP/src/mp_editor.master.vb"
         } | tr -d '\r' | sort -u)
rm -f "$IMG"/.grey*.png
mkdir -p "$SITE/skins/default/dev"
cp "$IMG/bg_db.png" "$SITE/skins/default/dev/"

# The site's own data (App_Data/base_configuration.xml: the base configuration a new database gets).
cp -r "$ROOT/site/App_Data" "$SITE/"
# App_Data/base_configuration.bin: the same rows as Queries2.Messages reads its default message templates (tables under
# their physical names, HelpersObnorelPublic.Data.SerializeDataset, compressed, with the key the code names).
csharp -r:"$SITE/bin/Helpers.dll" -r:System.Data -r:System.Xml -e "var ds = new System.Data.DataSet(); ds.ReadXml(\"$SITE/App_Data/base_configuration.xml\");
  foreach (System.Data.DataTable t in ds.Tables) t.TableName = HelpersAutoprov.DB.GetTableName((AutoprovConsts.dbTables)System.Enum.Parse(typeof(AutoprovConsts.dbTables), t.TableName, true));
  System.IO.File.WriteAllBytes(\"$SITE/App_Data/base_configuration.bin\", HelpersObnorelPublic.Data.SerializeDataset(ds, true, \"YOUR_DATASET_KEY\"));" > /dev/null

# The app-data folder's files the code reads from it (site/AppData: base_params.xml, the params template …), each
# copied only when the folder has none.
for f in "$ROOT"/site/AppData/*; do [ -e "$APPDATA$(basename "$f")" ] || cp "$f" "$APPDATA"; done

sed "s#@APP_DATA_FOLDER@#${APPDATA//#/\\#}#g" "$ROOT/site/web.config" > "$SITE/web.config"

echo "layout.sh: $SITE: $n_gen compiled pages/controls, $n_markup markup files, $n_ashx handlers, $n_img placeholder images$([ -f "$SITE/bin/App_global.asax.compiled" ] && echo ", global.asax")" >&2
