Option Explicit On

' Members of CGeneticAlgorithm its other pieces use and none holds.
Partial Public Class CGeneticAlgorithm

    Private Const C_MODULE As String = "CGeneticAlgorithm"

    ' A GA named sName (its tables' prefix) over nNumGenes genes, keeping its tables in the database
    ' sPath, with the default settings.
    Public Sub New(ByVal sName As String, ByVal nNumGenes As Short, ByVal sPath As String)
        msName = sName : msPath = sPath : mnNumGenes = nNumGenes
        InitializeSettings(True)
    End Sub

    ' The side a gene's signal serves (the numbers frmGARun passes in anSigTypes).
    Public Enum enuSignalTypes As Integer
        enuBoth = 0
        enuLongs = 1
        enuShorts = 2
    End Enum

    ' A rule's gene value that takes no part in the rule (don't care).
    Public Enum enuGeneStates As Integer
        enuIgnoreWeight = -1
    End Enum

    ' A copy of dt whose rows are all new, so an adapter's Update inserts them.
    Private Shared Function CopyAdd(ByVal dt As DataTable) As DataTable
        Dim dtNew As DataTable = dt.Clone()
        For Each oRow As DataRow In dt.Rows
            If oRow.RowState <> DataRowState.Deleted Then dtNew.Rows.Add(oRow.ItemArray)
        Next
        Return dtNew
    End Function

End Class
