Imports System.Windows.Forms
Imports MelveNo
Imports Xunit

' The chart print dialog of the running program (StartTests' program, as BookTests).
<Collection("Book.MenuTests")>
Public Class ChartPrintTests

    Public Sub New()
        ' The program is started only once across test instances; later constructors find
        ' StartTests.moMain already set and reuse it.
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    ' A relative range with no number of bars is refused with a message; the dialog stays open and, cancelled, prints
    ' nothing.
    <Fact>
    Public Sub ChartPrintRefusesAnEmptyRelativeRange()
        Dim oForm As New frmChartPrint
        Dim sMessage As String = Nothing, bStillOpen As Boolean, nStep As Integer
        Dim oTimer As New Timer With {.Interval = 100}
        ' Each tick runs on the UI thread inside Edit's modal loop and advances nStep: 0 fills the
        ' form and clicks OK, 1 waits for the message, 2 is done. Any other visible modal form is
        ' taken for the message box, its title kept and the box closed.
        AddHandler oTimer.Tick,
            Sub()
                Dim oBox = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot oForm AndAlso f.Visible AndAlso f.Modal)
                If oBox IsNot Nothing Then
                    sMessage = oBox.Text
                    oBox.Close()
                ElseIf nStep = 0 AndAlso oForm.Visible Then
                    nStep = 1
                    CType(oForm.Controls.Find("optRelative", True)(0), RadioButton).Checked = True
                    oForm.Controls.Find("txtLength", True)(0).Text = ""
                    ' Clicked through BeginInvoke so that the message box OK opens comes up after
                    ' this tick returns, not inside the handler.
                    oForm.BeginInvoke(Sub() CType(oForm.Controls.Find("cmdOK", True)(0), Button).PerformClick())
                ElseIf nStep = 1 AndAlso sMessage IsNot Nothing Then
                    nStep = 2
                    bStillOpen = oForm.Visible
                    oTimer.Stop()
                    oForm.Close()
                End If
            End Sub
        oTimer.Start()
        ' Closed rather than confirmed, Edit returns False.
        Assert.False(oForm.Edit(frmChartPrint.enuPrintMode.enuPMODE_SINGLE_CHART, "ABC", DrasaDex.enuPeriodicity.enuPeriodDaily, 1, Now.AddDays(-30), Now))
        Assert.True(bStillOpen)
        Assert.Equal("Invalid 'bars back' value.", sMessage)
    End Sub

End Class
