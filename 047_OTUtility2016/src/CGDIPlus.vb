' Colour conversions between GDI+ (ARGB) and the OLE colours (BGR) the chart canvas and settings keep.
Public Class CGDIPlus

    ' An ARGB colour (Color.ToArgb) as an OLE colour: red and blue swapped, alpha dropped.
    Public Shared Function ReverseColor(ByVal nArgb As Integer) As Integer
        Return ((nArgb And &HFF) << 16) Or (nArgb And &HFF00) Or ((nArgb >> 16) And &HFF)
    End Function

End Class
