#!/bin/bash
# Stand-in for the .NET Framework SDK installation whose tools 006 WebReference runs for a web
# reference (disco.exe and wsdl.exe from the SDK's bin folder, csc.exe from the framework folder).
# It lays out those two folders here with Mono's tools - disco.exe and wsdl.exe (Debian package
# mono-devel) and, as csc.exe, a script running Mono's C# compiler mcs.exe (mono-mcs; Debian's Mono
# has no csc) with the framework references csc takes by default from its csc.rsp, which mcs lacks -
# and writes the registry values the code reads them from, HKLM\software\microsoft\.NetFramework:
# sdkinstallrootv1.1 (+ "bin") and installroot (+ "v1.1.4322"), into Mono's registry
# (/etc/mono/registry).
set -e
here=$(cd "$(dirname "$0")" && pwd)
mono=/usr/lib/mono/4.5
mkdir -p "$here/sdk/bin" "$here/framework/v1.1.4322"
ln -sf "$mono/disco.exe" "$mono/wsdl.exe" "$here/sdk/bin/"
printf '#!/bin/sh\nexec mono %s/mcs.exe -r:System.Web.Services.dll -r:System.Web.dll -r:System.Xml.dll -r:System.Data.dll "$@"\n' "$mono" > "$here/framework/v1.1.4322/csc.exe"
chmod +x "$here/framework/v1.1.4322/csc.exe"
csharp -e "var k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"software\\microsoft\\.NetFramework\"); k.SetValue(\"sdkinstallrootv1.1\", \"$here/sdk/\"); k.SetValue(\"installroot\", \"$here/framework/\"); k.Close();"
