' Event data that passes a CNamedFormula to handlers, together with a string held in OldName.
Imports OTVBAParser2016

Public Class NamedFormulaEventArgs
    Inherits EventArgs

    Public NamedFormula As CNamedFormula
    Public OldName As String
End Class
