Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

<Assembly: AssemblyCompany("SourceCode")>
<Assembly: AssemblyVersion("3.4138.1.0")> 
<Assembly: AssemblyFileVersion("3.4138.1.0")>
<Assembly: AssemblyProduct("K2.net 2003")>
<Assembly: AssemblyTrademark("K2.net 2003")> 
<Assembly: Guid("a6de12a3-352b-49f8-8d4c-8bff9684509c")>
<Assembly: Reflection.AssemblyInformationalVersionAttribute("3.0.4138.1")>
<Assembly: CLSCompliant(False)> 
