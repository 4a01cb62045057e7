#!/usr/bin/env bash
# README step: registers the Word and Excel stand-ins (stubs/OfficeStandIns) as installing Word and
# Excel would, so the program's availability checks find them: writes
# HKEY_CLASSES_ROOT\Word.Application\CurVer and HKEY_CLASSES_ROOT\Excel.Application\CurVer
# (default value "<ProgId>.16"). Mono keeps that part of the registry in files under
# /etc/mono/registry/ClassesRoot (or $MONO_REGISTRY_PATH/ClassesRoot), so this needs write access
# there (root). The stand-in classes themselves are found by CreateObject through their ProgId in
# OfficeStandIns.dll, which the build puts beside the program.
set -euo pipefail
csharp -e '
foreach (string p in new[] { "Word.Application", "Excel.Application" })
{
    using (var k = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(p + "\\CurVer"))
        k.SetValue(string.Empty, p + ".16");
    System.Console.WriteLine("registered " + p + " (CurVer " + p + ".16)");
}'
