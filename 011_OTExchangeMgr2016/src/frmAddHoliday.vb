Option Explicit On

' Adds a holiday of an exchange: a whole day, or a partial day on which the exchange is open only between
' the times given; the holiday dialog saves it.
Friend Class frmAddHoliday
    Inherits Form

    ''' <summary>
    ''' Owner that receives the holiday when OK is clicked. Initialize must set it before the dialog
    ''' is shown, because cmdOK_Click calls SaveHoliday on it without checking.
    ''' </summary>
    Private moOwner As frmExchangeHolidayEdit
    Private msCountry As String
    Private msExchange As String
    ''' <summary>
    ''' Only the date part of this picker's value is read, in cmdOK_Click.
    ''' </summary>
    Private ReadOnly dtpDate As New DateTimePicker With {.Left = 110, .Top = 10, .Width = 150, .Format = DateTimePickerFormat.Short}
    Private WithEvents chkPartial As New CheckBox With {.Text = "Partial day, open from", .Left = 10, .Top = 40, .Width = 150}
    ''' <summary>
    ''' The start and end pickers are enabled only while chkPartial is checked, and only their time
    ''' of day is read.
    ''' </summary>
    Private ReadOnly dtpStart As New DateTimePicker With {.Left = 10, .Top = 65, .Width = 110, .Format = DateTimePickerFormat.Time, .ShowUpDown = True, .Enabled = False}
    Private ReadOnly dtpEnd As New DateTimePicker With {.Left = 150, .Top = 65, .Width = 110, .Format = DateTimePickerFormat.Time, .ShowUpDown = True, .Enabled = False}
    Private WithEvents cmdOK As New Button With {.Text = "OK", .Left = 100, .Top = 100}
    ''' <summary>
    ''' Cancel has no click handler: its DialogResult closes the dialog without calling SaveHoliday.
    ''' </summary>
    Private ReadOnly cmdCancel As New Button With {.Text = "Cancel", .Left = 185, .Top = 100, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Add Holiday"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Size(270, 135)
        Controls.Add(New Label With {.Text = "Date", .Left = 10, .Top = 13, .Width = 90})
        Controls.Add(New Label With {.Text = "to", .Left = 125, .Top = 68, .Width = 20})
        Controls.AddRange(New Control() {dtpDate, chkPartial, dtpStart, dtpEnd, cmdOK, cmdCancel})
        AcceptButton = cmdOK : CancelButton = cmdCancel
    End Sub

    ''' <summary>
    ''' Only the time of day of dStartTime and dEndTime is kept, moved onto today. For example, a
    ''' start of 15:30 on any date shows as today at 15:30.
    ''' </summary>
    Public Sub Initialize(ByVal oOwner As frmExchangeHolidayEdit, ByVal sCountry As String, ByVal sExchange As String, ByVal dStartTime As Date, ByVal dEndTime As Date)
        moOwner = oOwner
        msCountry = sCountry
        msExchange = sExchange
        dtpDate.Value = Today
        dtpStart.Value = Today + dStartTime.TimeOfDay
        dtpEnd.Value = Today + dEndTime.TimeOfDay
    End Sub

    Private Sub chkPartial_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPartial.CheckedChanged
        dtpStart.Enabled = chkPartial.Checked
        dtpEnd.Enabled = chkPartial.Checked
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim dDay As Date = dtpDate.Value.Date
        If chkPartial.Checked Then
            ' Only times of day are compared, so equal times are refused. A span across midnight,
            ' such as 22:00 to 02:00, is refused too. The dialog stays open so the times can be
            ' corrected.
            If dtpEnd.Value.TimeOfDay <= dtpStart.Value.TimeOfDay Then
                MsgBox("The end time must lie after the start time.", MsgBoxStyle.Exclamation, "Add Holiday")
                Exit Sub
            End If
            ' Both times are put onto the chosen day, so start and end share one date. True marks
            ' the holiday as partial.
            moOwner.SaveHoliday(msCountry, msExchange, dDay + dtpStart.Value.TimeOfDay, dDay + dtpEnd.Value.TimeOfDay, True)
        Else
            ' A whole day is saved as 00:00 to 23:59 of the chosen day: 23 * 60 + 59 = 1439
            ' minutes after midnight.
            moOwner.SaveHoliday(msCountry, msExchange, dDay, dDay.AddMinutes(23 * 60 + 59), False)
        End If
        ' Closes the modal dialog with OK, reached only after SaveHoliday has returned.
        DialogResult = DialogResult.OK
    End Sub

End Class
