Option Explicit On
Option Strict On

Imports System.Reflection
Imports System.Runtime.InteropServices

''' <summary>
''' project version for otcontrol.dll:
''' </summary>
<Assembly: AssemblyVersion("22.3.26.0")> 

<Assembly: AssemblyDescription("OpenTrader Control Library")> 
<Assembly: AssemblyTitle("OTControl")> 

<Assembly: CLSCompliant(False)> 
'// The following GUID is for the ID of the typelib if this project is exposed to COM
<Assembly: Guid(modGUIDs.ASSEMBLY_GUID)> 
