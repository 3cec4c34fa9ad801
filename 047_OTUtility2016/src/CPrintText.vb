Option Explicit On

Imports System.Drawing.Printing

' Prints a text (a script) with the product name and document title as header, page after page.
Public Class CPrintText

    Public Property ProductName As String = ""

    Public Sub Print(ByVal sTitle As String, ByVal sSubTitle As String, ByVal sText As String)
        ' Turning CRLF into LF before splitting gives one entry per line. The queue is shared by
        ' every PrintPage call, so each page resumes where the last stopped.
        Dim asLines As New Queue(Of String)(sText.Replace(vbCrLf, vbLf).Split(ChrW(10)))
        Using oDoc As New PrintDocument, oFont As New Font("Courier New", 9), oHead As New Font("Arial", 10, FontStyle.Bold)
            oDoc.DocumentName = sTitle
            AddHandler oDoc.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                           Dim y As Single = e.MarginBounds.Top
                                           ' Every page repeats this header; the subtitle and its
                                           ' two-space separator are added only when the subtitle
                                           ' is not empty.
                                           e.Graphics.DrawString(ProductName & "  -  " & sTitle & If(sSubTitle = "", "", "  " & sSubTitle), oHead, Brushes.Black, e.MarginBounds.Left, y)
                                           y += oHead.GetHeight(e.Graphics) * 2
                                           ' A line is drawn only if its full height fits above
                                           ' the bottom margin.
                                           Do While asLines.Count > 0 AndAlso y + oFont.GetHeight(e.Graphics) <= e.MarginBounds.Bottom
                                               e.Graphics.DrawString(asLines.Dequeue(), oFont, Brushes.Black, e.MarginBounds.Left, y)
                                               y += oFont.GetHeight(e.Graphics)
                                           Loop
                                           ' While lines remain, True makes PrintDocument raise
                                           ' PrintPage again for the next page.
                                           e.HasMorePages = asLines.Count > 0
                                       End Sub
            Using oDlg As New PrintDialog With {.Document = oDoc, .UseEXDialog = True}
                ' Printing happens inside the Using block, so both fonts stay undisposed until the
                ' last page is drawn.
                If oDlg.ShowDialog() = DialogResult.OK Then oDoc.Print()
            End Using
        End Using
    End Sub

End Class
