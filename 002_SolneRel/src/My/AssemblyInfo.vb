Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

' Product, Title and Company give PNAME, MNAME and CNAME (see AssemblyAttributeInfo), and with
' them the registry key Software\CNAME\PNAME and the temp folder.
<Assembly: AssemblyTitle("SolneRel")>
<Assembly: AssemblyDescription("Backup and restore of SQL Server databases")>
<Assembly: AssemblyCompany("SolneRel")>
<Assembly: AssemblyProduct("SolneRel")>
<Assembly: AssemblyCopyright("Copyright ©")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
<Assembly: InternalsVisibleTo("VbTests")>
