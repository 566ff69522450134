Imports System
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

<Assembly: Reflection.AssemblyCompany("Beispiel Software")> 

<Assembly: AssemblyProduct("ColdAbgleich")> 
<Assembly: AssemblyTitle("belviBex - Coldabgleich")> 
<Assembly: AssemblyDescription("belviBex - Coldabgleich")> 
<Assembly: AssemblyCopyright("Copyright © 2010 Beispiel Software")> 

' Version information for an assembly consists of the following four values:
'
'      Major Version
'      Minor Version 
'      Build Number
'      Revision
'
' Specify all the values or you can default the Revision and Build Numbers 
' by using the '*' as shown below:
<Assembly: AssemblyVersion("1.0.0.0")> 
<Assembly: CLSCompliant(True)> 
<Assembly: ComVisible(False)> 
