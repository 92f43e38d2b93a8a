Imports System.Reflection
Imports System.Resources
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("ZalsaDex")>
<Assembly: AssemblyDescription("")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyCompany("ValretroSystems Corporation")>
<Assembly: AssemblyProduct("")>
<Assembly: AssemblyCopyright("Copyright By VALRETROSystems")>
<Assembly: AssemblyTrademark("")>
<Assembly: NeutralResourcesLanguage("en-US")>

' In SDK-style projects such as this one, several assembly attributes that were historically
' defined in this file are now automatically added during build and populated with
' values defined in project properties. For details of which attributes are included
' and how to customise this process see: https://aka.ms/assembly-info-properties
