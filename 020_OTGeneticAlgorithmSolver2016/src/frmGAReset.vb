' Runs a confirmation dialog for deleting knowledge bases and data samples. The caller uses
' Initialize to disable the checkbox for any item that does not exist, shows the form, and after
' it closes reads both check states with GetValues. cmdOK_Click sets DialogResult to OK only after
' the user confirms the deletion in a message box. Cancel, or OK with nothing checked, closes the
' form without setting it.
Imports DrasaDex
Imports OTUtility2016
Imports System
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Runtime.InteropServices


Public Class frmGAReset

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Const cstrFunctionName As String = "frmGAReset.cmdOK_Click"
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strTemp As String

            ' Builds the phrase for the prompt from the two checkboxes; for example, both checked
            ' gives knowledge bases and data samples. The empty string is never shown, because the
            ' prompt below needs at least one box checked.
            If chkResetKBs.Checked And chkResetSamples.Checked Then
                strTemp = TL("knowledge bases and data samples")
            ElseIf chkResetKBs.Checked Then
                strTemp = TL("knowledge bases")
            ElseIf chkResetSamples.Checked Then
                strTemp = TL("data samples")
            Else
                strTemp = ""
            End If

            If (chkResetKBs.Checked Or chkResetSamples.Checked) Then
                ' Answering No leaves the form open with both choices intact. With nothing checked
                ' the form just closes, and if it was shown modally its DialogResult becomes
                ' Cancel, so only OK signals a confirmed deletion.
                If MsgBox(TL("You are about to delete the ") & strTemp & TL(". Are you sure?"), MsgBoxStyle.YesNo, TL("Reset")) = MsgBoxResult.Yes Then
                    DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Else
                Me.Close()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Const cstrFunctionName As String = "frmGAReset.cmdCancel_Click"
        Dim sNativeInfo As String = String.Empty

        Try
            Me.Close()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Only relabels and disables a checkbox when its item is absent. The Checked state is not
    ''' changed, so GetValues still returns whatever that box holds.
    ''' </summary>
    Public Sub Initialize(ByVal bKBs As Boolean, ByVal bSamples As Boolean)
        Const cstrFunctionName As String = "frmGAReset.Initialize"
        Dim sNativeInfo As String = String.Empty

        Try
            If bKBs = False Then
                chkResetKBs.Text = TL("No knowledge bases")
                chkResetKBs.Enabled = False
            End If

            If bSamples = False Then
                chkResetSamples.Text = TL("No data samples")
                chkResetSamples.Enabled = False
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Copies both check states into the ByRef arguments. If the filter accepts an exception here,
    ''' the arguments keep whatever values the caller passed in.
    ''' </summary>
    Public Sub GetValues(ByRef bDeleteKBs As Boolean, ByRef bDeleteSamples As Boolean)
        Const cstrFunctionName As String = "frmGAReset.GetValues"
        Dim sNativeInfo As String = String.Empty

        Try
            bDeleteKBs = chkResetKBs.Checked
            bDeleteSamples = chkResetSamples.Checked
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub


End Class
