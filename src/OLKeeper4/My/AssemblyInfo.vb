Imports System.Reflection
Imports System.Runtime.InteropServices

' The licence code reads the major version: its version-info format is 4.
<Assembly: AssemblyTitle("OLKeeper")>
<Assembly: AssemblyDescription(AsmInfo.Description)>
<Assembly: AssemblyCompany("PrideTor")>
<Assembly: AssemblyProduct("OLKeeper")>
<Assembly: AssemblyCopyright("Copyright © PrideTor")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("4.0.0.0")>
<Assembly: AssemblyFileVersion("4.0.0.0")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("OLKeeper4.Tests")>
