' Reads a whole text file into one string and writes either a string or a byte array to a file,
' all through shared methods on a class whose private constructor blocks instances.
Imports System.DateTime
Imports Microsoft.Win32
Imports System.IO
Imports System.Windows.Forms
Imports OmniPilotLanguage2016

Friend Class CFile
	''**************************************************************************************************
	''
	''**************************************************************************************************
	Private Sub New()
		'Hide the new
	End Sub
	''**************************************************************************************************
	''
	''**************************************************************************************************
	Friend Shared Function Load(ByVal sPath As String) As String
		' The constructor opens the file at once, so a missing path throws here, and with no Try
		' the exception goes straight to the caller.
		Dim oStream As New StreamReader(sPath)

		' Starting from vbNullString and appending still yields an empty string for an empty file,
		' because ReadToEnd returns an empty string.
		Load = vbNullString
		Load &= oStream.ReadToEnd
		oStream.Close()
	End Function
	''**************************************************************************************************
	''
	''**************************************************************************************************
	Friend Shared Sub Save(ByVal sPath As String, ByVal sData As String)
		' A StreamWriter built from only a path creates or overwrites the file and writes UTF-8
		' without a byte order mark.
		Dim oStream As New StreamWriter(sPath)

		oStream.Write(sData)
		oStream.Close()
	End Sub
	''**************************************************************************************************
	''
	''**************************************************************************************************
	Friend Shared Sub Save(ByVal sPath As String, ByVal abData() As Byte)
		' File.Create truncates an existing file, so the bytes replace any earlier content.
		Dim oStream As FileStream = File.Create(sPath)

		' Writes the whole array from offset 0.
		oStream.Write(abData, 0, abData.Length)
		oStream.Close()
	End Sub
End Class
