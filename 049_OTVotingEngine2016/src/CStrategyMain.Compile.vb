Option Explicit On

Imports DrasaDex

Partial Public Class CStrategyMain

    ' Readies the strategy to run: each checked system block must find its plug-in system. The blocks that
    ' cannot are listed (shown with bShowErrors); True when none.
    Public Function CompileStrategy(ByVal sStrategy As String, ByVal bShowErrors As Boolean) As Boolean
        Dim asFailed As New List(Of String)
        For Each oNode As CVotingTree In moTree.GetTreeCollection().Values
            Dim oBlock As CSystemBlock = TryCast(oNode.moBlock, CSystemBlock)
            If oBlock IsNot Nothing AndAlso oBlock.BlockChecked AndAlso oBlock.CreateSystem() Is Nothing Then asFailed.Add(oBlock.Name & " (" & oBlock.ProgId & ")")
        Next
        If asFailed.Count > 0 AndAlso bShowErrors Then MsgBox(TL("Strategy '%1': these blocks find no system: %2", sStrategy, String.Join(", ", asFailed)), MsgBoxStyle.Exclamation, TL("Strategy"))
        Return asFailed.Count = 0
    End Function

End Class
