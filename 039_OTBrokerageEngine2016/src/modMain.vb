Imports DrasaDex

Friend Module modMain
	Friend Const PROJECT_NAME As String = "Brokerage Engine Library"
	' the licence object of this library (CTesting.Initialize); DrasaDex.CSecurity refuses every authorization
	Friend goSecurity As New CSecurity
End Module
