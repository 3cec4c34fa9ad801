Imports OTVBA2016

Partial Public Class CFormulaBuildingBlockOmniLanguage

    ''' <summary>
    ''' Hands all four strings unchanged to the base constructor and adds nothing of its own.
    ''' </summary>
    Public Sub New(ByVal sCategory As String, ByVal sShortName As String, ByVal sLongFormula As String, ByVal sShortFormula As String)
        MyBase.New(sCategory, sShortName, sLongFormula, sShortFormula)
    End Sub

End Class
