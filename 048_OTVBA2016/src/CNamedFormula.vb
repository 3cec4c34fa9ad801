Namespace Global.OTVBAParser2016

    ' A formula saved under a name (the formula library of the builder).
    Public Class CNamedFormula
        Public Name As String
        Public FormulaText As String
        Public Description As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal sName As String, ByVal sFormulaText As String, Optional ByVal sDescription As String = "")
            Name = sName : FormulaText = sFormulaText : Description = sDescription
        End Sub
    End Class

End Namespace
