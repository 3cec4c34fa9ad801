' Writes a newline followed by three spaces per indent level, so an nIndent of 2 gives six spaces;
' zero or negative writes only the newline.
Option Strict Off
Option Explicit On

Module modEasySetupUtils
	
	Public Sub XMLNewLine(ByVal xmlFile As System.Xml.XmlTextWriter, ByVal nIndent As Integer)
		
		If nIndent > 0 Then
			xmlFile.WriteWhitespace(vbNewLine & New String(" ", 3 * nIndent))
		Else
			xmlFile.WriteWhitespace(vbNewLine)
		End If
	End Sub

End Module
