Option Explicit On

' Reading and writing the settings files kept as XML (DSS signal ranks and market filters ...).
Public Module modXmlUtils

    ' The text of the node or attribute sXPath selects under oNode ("@Name"), "" when there is none.
    Public Function GetXMLValue(ByVal oNode As Xml.XmlNode, ByVal sXPath As String) As String
        Dim oValue As Xml.XmlNode = oNode.SelectSingleNode(sXPath)
        Return If(oValue Is Nothing, "", oValue.InnerText)
    End Function

    ' A line break, then three spaces per indent level.
    Public Sub XMLNewLine(ByVal oWriter As Xml.XmlTextWriter, ByVal nIndent As Integer)
        oWriter.WriteWhitespace(vbNewLine & New String(" "c, 3 * nIndent))
    End Sub

    ' A number written in the settings files' US format ("1234.5"), whatever this computer's culture.
    Public Function StringToDecimalUS(ByVal sNumber As String) As Decimal
        Return Decimal.Parse(sNumber, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
