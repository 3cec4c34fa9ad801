Option Explicit On

Imports DrasaDex

' The report of one GA rule: the samples it fires on (symbol, date, bars in trade, profit, APR,
' excursion) with their count and averages, shown in a window.
Public Class CGARulesReport

    ''' <summary>
    ''' The name starts empty, so the title and summary still work if Initialize was never called.
    ''' </summary>
    Private msName As String = ""
    Private mnRule As Integer
    Private moData As DataSet

    ''' <summary>
    ''' Call this before Summary or GenerateReport; with no data set they show 0 hits and an empty
    ''' grid.
    ''' </summary>
    Public Sub Initialize(ByVal sName As String, ByVal nRule As Integer, ByVal oData As DataSet)
        msName = sName : mnRule = nRule : moData = oData
    End Sub

    ' The summary line of the report.
    Public Function Summary() As String
        ' Only the first table of the data set is read.
        Dim dt As DataTable = If(moData Is Nothing OrElse moData.Tables.Count = 0, Nothing, moData.Tables(0))
        Dim nHits As Integer = If(dt Is Nothing, 0, dt.Rows.Count)
        Dim s As String = String.Format("{0} rule {1}: {2} hits", msName, mnRule, nHits)
        If nHits > 0 Then
            ' Fields with no column in the table are skipped.
            For Each sField As String In New String() {"Profit", "APR", "Excursion", "BarsInTrade"}
                If Not dt.Columns.Contains(sField) Then Continue For
                Dim dSum As Double = 0
                For Each r As DataRow In dt.Rows
                    ' A DBNull adds nothing to the sum but still counts in nHits: profits 10,
                    ' DBNull and 20 over 3 rows average 10.
                    If Not IsDBNull(r(sField)) Then dSum += CDbl(r(sField))
                Next
                s &= String.Format(", avg {0} {1:0.###}", sField, dSum / nHits)
            Next
        End If
        Return s
    End Function

    Public Sub GenerateReport(ByVal bModal As Boolean)
        Dim frm As New Form With {.Text = TL("Rule Report") & " - " & msName, .Width = 640, .Height = 420}
        Dim lbl As New Label With {.Dock = DockStyle.Top, .Height = 36, .Text = Summary()}
        Dim grd As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        If moData IsNot Nothing AndAlso moData.Tables.Count > 0 Then grd.DataSource = moData.Tables(0)
        ' The label is added last, so it docks to the top first and the grid fills the space below
        ' it.
        frm.Controls.Add(grd) : frm.Controls.Add(lbl)
        ' A modal window blocks until it is closed; otherwise the call returns at once.
        If bModal Then frm.ShowDialog() Else frm.Show()
    End Sub

End Class
