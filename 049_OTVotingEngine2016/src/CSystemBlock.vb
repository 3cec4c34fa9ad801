Option Explicit On

Imports DrasaDex

' A strategy block that votes with a system of a plug-in library (ProgId, parameter values and
' weight): long while the system's last entry was long, short while it was short.
Public Class CSystemBlock
    Inherits CStrategyBlockBase

    Public Property ProgId As String = ""
    Public Property Weight As Single = 1
    ''' <summary>
    ''' One value per system parameter, by index; CreateSystem writes them over the system's
    ''' parameters in order and appends any extra ones, and EditSettings rebuilds the list from its
    ''' grid.
    ''' </summary>
    Public Parameters As New List(Of Single)

    ' The system of the block with its parameters set; Nothing when its library is not loaded.
    Public Function CreateSystem() As CSystemBase
        Dim oSystem As CSystemBase = TryCast(CVotingEngineLib.CreatePlottableObject(ProgId), CSystemBase)
        If oSystem Is Nothing Then Return Nothing
        ' With an empty list the system keeps its own parameter values; values past NumParameters
        ' are appended as unnamed float parameters.
        For i As Integer = 0 To Parameters.Count - 1
            If i < oSystem.NumParameters Then oSystem.ParameterValue(i) = Parameters(i) Else oSystem.AddParameter("", enuParamType.enuParamTypeFloat, Parameters(i))
        Next
        Return oSystem
    End Function

    ' Per bar +1 (long), -1 (short) or 0 (flat) from the system's trades over oDP.
    Public Function Positions(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase) As Integer()
        ' The array starts all zeros (flat), and it is returned that way when the system cannot be
        ' created or its signals do not run.
        Dim anPos(oDP.NumRec - 1) As Integer
        Dim oSystem As CSystemBase = CreateSystem()
        If oSystem Is Nothing Then Return anPos
        Dim oSignals As New CSignalsBase
        If Not oSystem.RunSignals(oDP, oSignals, oIndicators) Then Return anPos
        Dim nStart As Integer = -1, nEntryTrade, nExitTrade, nEntry, nExit As Integer
        Dim fPrice As Single, bLong As Boolean
        Do While oSignals.GetNextTrade(nStart, nEntryTrade, nExitTrade, nEntry, nExit, fPrice, bLong)
            ' A trade whose exit is not after its entry, or whose exit is on or past the last bar,
            ' holds its side to the end of the data; otherwise it holds until the bar before the
            ' exit. For example, with 100 bars, entry 10 and exit 15 fill bars 10 to 14, while
            ' exit 99 fills 10 to 99.
            Dim nLast As Integer = If(nExit <= nEntry OrElse nExit >= oDP.NumRec - 1, oDP.NumRec - 1, nExit - 1)
            For i As Integer = nEntry To nLast
                anPos(i) = If(bLong, 1, -1)
            Next
            ' Such a trade already reached the last bar, and setting nStart from its exit could
            ' move the search backwards, so the loop ends here.
            If nExit <= nEntry Then Exit Do
            nStart = nExit - 1
        Loop
        Return anPos
    End Function

    Public Overrides Function EditSettings(ByVal sProfileName As String, ByVal sPath As String, ByVal oParent As Object) As Boolean
        Dim frm As New Form With {.Text = Name, .Width = 360, .Height = 300, .StartPosition = FormStartPosition.CenterParent}
        Dim grd As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
        Dim btn As New Button With {.Text = TL("OK"), .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        grd.Columns.Add("Name", TL("Parameter")) : grd.Columns.Add("Value", TL("Value"))
        grd.Columns(0).ReadOnly = True
        grd.Rows.Add(TL("Weight"), Weight)
        Dim oSystem As CSystemBase = CreateSystem()
        ' The parameter rows come from the system when it loads; otherwise there is one row per
        ' stored value, labelled by number.
        For i As Integer = 0 To If(oSystem Is Nothing, Parameters.Count, oSystem.NumParameters) - 1
            grd.Rows.Add(If(oSystem Is Nothing, "#" & (i + 1), oSystem.ParameterName(i)), If(i < Parameters.Count, Parameters(i), oSystem.ParameterValue(i)))
        Next
        frm.Controls.Add(grd) : frm.Controls.Add(btn) : frm.AcceptButton = btn
        ' Any result other than OK leaves Weight and Parameters unchanged.
        If frm.ShowDialog(TryCast(oParent, IWin32Window)) <> DialogResult.OK Then Return False
        Weight = CSng(grd.Rows(0).Cells(1).Value)
        Parameters.Clear()
        ' Row 0 holds the weight, so the parameters start at row 1; afterwards Parameters has
        ' exactly one value per row shown.
        For i As Integer = 1 To grd.Rows.Count - 1 : Parameters.Add(CSng(grd.Rows(i).Cells(1).Value)) : Next
        Return True
    End Function

End Class
