' One entry of the building-blocks toolbox: its category, short name and the text inserted (long form with
' placeholders and parameters, short form without).
Public Class CFormulaBuildingBlock

    Public ReadOnly Property Category As String
    Public ReadOnly Property ShortName As String
    Public ReadOnly Property LongFormula As String
    Public ReadOnly Property ShortFormula As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal sCategory As String, ByVal sShortName As String, ByVal sLongFormula As String, ByVal sShortFormula As String)
        Category = sCategory : ShortName = sShortName : LongFormula = sLongFormula : ShortFormula = sShortFormula
    End Sub

    Public Overridable Function GetBlockText(ByVal bUseLongName As Boolean, ByVal bAddDefaultParams As Boolean, ByVal bCodeOnly As Boolean, ByVal bAddDataParam As Boolean) As String
        Return If(bAddDefaultParams, LongFormula, ShortFormula)
    End Function

End Class
