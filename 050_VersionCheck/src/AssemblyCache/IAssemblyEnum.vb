' The types that Controllers.GetEnumerator (Fusion's CreateAssemblyEnum) declares; nothing in the
' program calls it (IsAssemblyInGAC looks in the cache folders instead), so no member is declared.

Namespace AssemblyCache
	Public Interface IAssemblyEnum
	End Interface

	<Flags()> _
	Public Enum CacheFlags
		ZAP = 1
		GAC = 2
		DOWNLOAD = 4
	End Enum
End Namespace
