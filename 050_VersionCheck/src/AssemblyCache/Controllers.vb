' Declares a native entry point into Fusion.dll for enumerating assemblies in the global assembly
' cache.
Imports System.Runtime.InteropServices

Namespace AssemblyCache
	Public Class Controllers
		<DllImport("Fusion.dll", EntryPoint:="CreateAssemblyEnum", CharSet:=CharSet.Auto, SetLastError:=True)> _
		Public Shared Function GetEnumerator(ByRef ppAsmCache As IAssemblyEnum, ByVal pAppCtx As IntPtr, ByVal pName As IntPtr, ByVal dwFlags As CacheFlags, ByVal pvReserved As IntPtr) As Integer
		End Function

	End Class
End Namespace
