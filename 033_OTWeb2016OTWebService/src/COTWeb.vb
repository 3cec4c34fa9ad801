Imports System.Configuration
Imports OTWeb2016.OTWebService

Namespace Global.OTWeb2016

	' The program's client of the maker's web service (039 CTesting.Initialize): the service at the address of the
	' program's OTWebServiceUrl setting (the README names the stand-in's).
	Public Class COTWeb

		' read once: under Mono the appSettings read empty once a SOAP call has been made
		Private Shared ReadOnly msUrl As String = ConfigurationManager.AppSettings("OTWebServiceUrl")
		Public ReadOnly Service As OTWebService.OTWebService

		Public Sub New()
			Service = New OTWebService.OTWebService(msUrl)
		End Sub

	End Class

End Namespace
