' Asks whether to enter a CD key for a newly found systems library and lets the user opt out of
' future prompts. Initialize builds the translated label and checkbox texts with the library name,
' and TranslateForm copies them onto the controls, so Initialize needs to have run before
' translation for those texts to appear. The checkbox state is mirrored into a field and read back
' through DoNotAskAgain.
Imports System.Runtime.InteropServices
Imports DrasaDex

Friend Class frmCDKeys
    Inherits DrasaDex.frmBase

    Private mbDoNotAskAgain As Boolean
    Private mbEnterCDKeys As Boolean
    Private msLblCDKeysText As String
    Private msChkAskTest As String

    Public Sub Initialize(ByVal sName As String)
        msLblCDKeysText = TL("A new systems library has been found (%1). Would you like to enter the CD-key?", sName)
        msChkAskTest = TL("Do not ask me again about %1 CD-Key.", sName)
    End Sub

    Private Sub chkAsk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAsk.Click
        Dim sNativeInfo As String = String.Empty
        Try
            ' Reading Checked on each click keeps mbDoNotAskAgain equal to the checkbox, so
            ' DoNotAskAgain reflects the last toggle.
            mbDoNotAskAgain = chkAsk.Checked
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Public ReadOnly Property DoNotAskAgain() As Boolean
        Get
            DoNotAskAgain = mbDoNotAskAgain
        End Get
    End Property

    '************************************************************************************
    '*  Purpose: Translate user visible strings into the current language
    '*  Inputs: None
    '*  Returns: Nothing
    '************************************************************************************
    Protected Overrides Sub TranslateForm()
        cmdNo.Text = TL("&No")
        cmdYes.Text = TL("&Yes")
        Me.Text = TL("New Library Found")
        lblCDkeys.Text = msLblCDKeysText
        chkAsk.Text = msChkAskTest
    End Sub
End Class
