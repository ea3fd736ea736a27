#!/usr/bin/env bash
# Seeds the settings the programs build their SQL Server connection string from, pointing them at the
# SQL Server stand-in (start.sh) on 127.0.0.1: the values SQLServer, Instance ("<instance>,<port>": with a
# port the client connects straight to it), Database, SQLUser and SQLPass under
# HKEY_CURRENT_USER\Software\Dormetro\SecAttr (LinqLayer's RegistrySettings) and under its company folder
# <company> (the company list of the services and the cytelor server). Mono keeps this registry in
# ~/.mono/registry; the values are written through Mono's own registry classes (csharp, mono-complete).
# Usage: seed-registry.sh <company> [port]   (port default 14330)
set -euo pipefail
SEED_COMPANY="${1:?usage: seed-registry.sh <company> [port]}" SEED_PORT="${2:-14330}" csharp -e '
var company = Environment.GetEnvironmentVariable("SEED_COMPANY");
var port = Environment.GetEnvironmentVariable("SEED_PORT");
foreach (var path in new[] { @"Software\Dormetro\SecAttr", @"Software\Dormetro\SecAttr\" + company })
{
    using (var key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(path))
    {
        key.SetValue("SQLServer", "127.0.0.1");
        key.SetValue("Instance", "DormetroSystems," + port);
        key.SetValue("Database", "PelriNorPro");
        key.SetValue("SQLUser", "sa");
        key.SetValue("SQLPass", "stand-in");
    }
}
Console.WriteLine("registry: company " + company + " -> SQL Server stand-in on 127.0.0.1," + port);
'
