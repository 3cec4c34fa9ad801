Option Explicit On

' A SELECT statement taken apart: the whole text and its ORDER BY clause.
<ComClass(CSQLClassId, CSQLInterfaceId)>
Public Class CSQL

    Private msSQL As String = String.Empty

    Public Property SQL() As String
        Get
            Return msSQL
        End Get
        Set(ByVal Value As String)
            msSQL = If(Value, String.Empty)
        End Set
    End Property

    ' "ORDER BY ..." to the end of the statement (without a closing ";"), or "" when it has none.
    Public ReadOnly Property Sort() As String
        Get
            Dim i As Integer = msSQL.LastIndexOf("ORDER BY ", StringComparison.OrdinalIgnoreCase)
            If i < 0 Then Return String.Empty
            Return msSQL.Substring(i).Trim().TrimEnd(";"c).Trim()
        End Get
    End Property

End Class
