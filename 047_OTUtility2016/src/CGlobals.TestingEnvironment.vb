' Private enumeration naming the available testing environments.
Imports System.Net.Mail

Partial Public Class CGlobals
	Private Enum enuTestingEnvironment
		enuTestingEnvironmentDefault = 0
		''' <summary>
		''' Remaining members implicitly take values 1, 2 and 3.
		''' </summary>
		enuTestingEnvironmentLab
		enuTestingEnvironmentGame
		enuTestingEnvironmentTestProfile
	End Enum
End Class
