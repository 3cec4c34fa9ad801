' Lets the user add or edit one session (name, start and end weekday, start and end time) of a
' CExchange. Initialize must run first: it loads the fields from the exchange, or derives defaults
' when adding, fills the controls, and only then sets mbInitialized. The change handlers copy
' control values into the fields and mark the form dirty. Save writes the fields back through the
' exchange's setters or AddSession and closes; Cancel closes without writing.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex

Friend Class frmSessionEdit
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Shared, so every instance of this form sees the same two times; in add mode Initialize does
    ''' not reset them, so they keep whatever was last loaded or typed.
    ''' </summary>
    Private Shared mdStartTime As Date
    Private Shared mdEndTime As Date
    Private moExchange As CExchange

    Private mnSession As Integer
    Private msName As String
    ''' <summary>
    ''' Weekdays are numbered 1 to 7 and map to combo index weekday - 1.
    ''' </summary>
    Private mnStartWDay As Integer
    Private mnEndWDay As Integer
    Private mbDirty As Boolean
    Private mbAdding As Boolean
    ''' <summary>
    ''' Stays False while Initialize fills the controls, so the change events those assignments
    ''' raise do not overwrite fields or set mbDirty.
    ''' </summary>
    Private mbInitialized As Boolean

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Const PROC As String = "cmdCancel_Click"
        Dim sPrevErrNatStack As String = String.Empty

        Try

            Me.Close()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sPrevErrNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevErrNatStack, True)
        End Try
    End Sub


    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        Const PROC As String = "cmdSave_Click"
        Dim sPrevErrNatStack As String = String.Empty

        Try
            ' Adding always saves, even when nothing was changed, so pressing Save on a new
            ' session always creates it.
            If mbDirty Or mbAdding Then
                SaveData()
            End If
            Me.Close()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sPrevErrNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevErrNatStack, True)
        End Try
    End Sub

    Public Function Initialize(ByRef oExchange As CExchange, ByVal nSession As Integer, ByVal bAdd As Boolean) As Boolean
        mbInitialized = False

        If bAdd Then

            mbAdding = True

            msName = ""
            ' With no sessions, both days default to FirstDayOfWeek.Monday (2), which selects
            ' combo index 1.
            If oExchange.SessionCount <= 0 Then
                mnStartWDay = FirstDayOfWeek.Monday
                mnEndWDay = FirstDayOfWeek.Monday
            Else
                ' A new session follows the last one by one day, wrapping after 7: a last start
                ' day of 7 gives 8, which becomes 1.
                mnStartWDay = oExchange.GetSessionStartWDay(oExchange.SessionCount - 1) + 1
                If mnStartWDay > 7 Then mnStartWDay = 1
                mnEndWDay = oExchange.GetSessionEndWDay(oExchange.SessionCount - 1) + 1
                If mnEndWDay > 7 Then mnEndWDay = 1
            End If

        Else

            If nSession < 0 Or nSession >= oExchange.SessionCount Then Me.Close()

            With oExchange
                msName = .GetSessionName(nSession)
                mnStartWDay = .GetSessionStartWDay(nSession)
                mnEndWDay = .GetSessionEndWDay(nSession)
                mdStartTime = .GetSessionStartTime(nSession)
                mdEndTime = .GetSessionEndTime(nSession)
            End With

            mnSession = nSession
        End If

        moExchange = oExchange

        txtSessionName.Text = msName
        ' These assignments raise the controls' change events, which the mbInitialized guard
        ' ignores.
        cboStartDay.SelectedIndex = mnStartWDay - 1
        ' Option Strict Off lets the Date be converted to its display string implicitly here.
        txtStartTime.Text = mdStartTime
        cboEndDay.SelectedIndex = mnEndWDay - 1
        txtEndTime.Text = mdEndTime

        mbDirty = False
        mbInitialized = True
    End Function

    Private Sub SaveData()
        If Not mbAdding Then
            With moExchange
                ' The mnSession index saved by Initialize selects which session is overwritten.
                moExchange.SetSessionName(mnSession, msName)
                moExchange.SetSessionStartWDay(mnSession, mnStartWDay)
                moExchange.SetSessionStartTime(mnSession, mdStartTime)
                moExchange.SetSessionEndWDay(mnSession, mnEndWDay)
                moExchange.SetSessionEndTime(mnSession, mdEndTime)
                mbDirty = False
            End With
        Else
            ' AddSession receives only the hour and minute of each time, so any seconds typed are
            ' dropped; the session name is not passed.
            moExchange.AddSession(mnStartWDay, Hour(mdStartTime), Minute(mdStartTime), mnEndWDay, Hour(mdEndTime), Minute(mdEndTime))
            mbDirty = False
        End If
    End Sub


    Private Sub txtEndTime_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEndTime.TextChanged
        Const PROC As String = "txtEndTime_TextChanged"
        Dim sPrevErrNatStack As String = String.Empty

        Try
            ' The guard skips the change event raised when Initialize sets this text.
            If Not mbInitialized Then Exit Sub
            ' Text that does not parse as a date is ignored, so partial input while typing leaves
            ' the last valid time in mdEndTime.
            If IsDate(txtEndTime.Text) Then
                mdEndTime = CDate(txtEndTime.Text)
                mbDirty = True
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sPrevErrNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevErrNatStack, True)
        End Try
    End Sub


    Private Sub txtSessionName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSessionName.TextChanged
        Const PROC As String = "txtSessionName_TextChanged"
        Dim sPrevErrNatStack As String = String.Empty

        Try
            If Not mbInitialized Then Exit Sub
            msName = txtSessionName.Text
            mbDirty = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sPrevErrNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevErrNatStack, True)
        End Try
    End Sub


    Private Sub txtStartTime_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtStartTime.TextChanged
        Const PROC As String = "txtStartTime_TextChanged"
        Dim sPrevErrNatStack As String = String.Empty

        Try
            If Not mbInitialized Then Exit Sub
            ' As with the end time, only text that parses as a date replaces mdStartTime.
            If IsDate(txtStartTime.Text) Then
                mdStartTime = CDate(txtStartTime.Text)
                mbDirty = True
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sPrevErrNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevErrNatStack, True)
        End Try
    End Sub

    Private Sub cboEndDay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboEndDay.SelectedIndexChanged
        Const PROC As String = "cboEndDay_SelectedIndexChanged"
        Dim sPrevErrNatStack As String = String.Empty

        Try
            If mbInitialized = False Then Exit Sub
            ' Converts the zero-based combo index back to weekday 1 to 7; index 0 gives 1.
            mnEndWDay = cboEndDay.SelectedIndex + 1
            mbDirty = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sPrevErrNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevErrNatStack, True)
        End Try
    End Sub

    Private Sub cboStartDay_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStartDay.SelectedIndexChanged
        Const PROC As String = "cboStartDay_SelectedIndexChanged"
        Dim sPrevErrNatStack As String = String.Empty

        Try
            If mbInitialized = False Then Exit Sub
            ' Same mapping as the end day: index 6 gives weekday 7.
            mnStartWDay = cboStartDay.SelectedIndex + 1
            mbDirty = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sPrevErrNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sPrevErrNatStack, True)
        End Try
    End Sub

End Class
