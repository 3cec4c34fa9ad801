Namespace Global.OTWeb2016

	' The program's client of the maker's web service (039 CTesting.Initialize).
	Public Class COTWeb
	End Class

End Namespace
