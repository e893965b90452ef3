# Sourced by the run scripts: setreg <key> <name> <value> writes a string value under HKCU in Mono's registry, which
# keeps HKCU under ~/.mono/registry/CurrentUser, one values.xml per key (key path in lower case).
setreg() {
  local f=~/.mono/registry/CurrentUser/$1/values.xml
  mkdir -p "$(dirname "$f")"
  [ -f "$f" ] || printf '<values>\n</values>\n' >"$f"
  sed -i "/<value name=\"$2\"/{N;d}" "$f"
  sed -i "s|</values>|<value name=\"$2\"\ntype=\"string\">$3</value>\n</values>|" "$f"
}
