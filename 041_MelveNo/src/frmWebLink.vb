' Presents a modal dialog for editing a research link's name and URL. ShowUI restores the saved
' window position, fills both text boxes, shows the form, then saves the position. It copies the
' trimmed entries back to the caller only when the dialog ends with OK. The OK button sets that
' result only after ValidData accepts the input, so a confirmed result always has a non-blank name
' and URL.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex.modLocalize
Imports DrasaDex.modOTError
Imports DrasaDex.frmBase
Imports OTUtility2016.modUtilityMain
<ComClass("EA00B73D-8301-4739-8B4E-64B5179077EE", "45E818F6-F2E8-487D-9757-2A13CBE6EB59")> _
Public Class frmWebLink
    Inherits DrasaDex.frmBase

#Region " Description "
    '''************************************************************************************
    ''' Procedure : ShowUI
    ''' Arguments : sName
    '''             sURL
    ''' Returns   : Boolean
    '''************************************************************************************
#End Region
    ''' <summary>
    ''' Both arguments are in-out: they seed the text boxes and are overwritten only on
    ''' confirmation, so after a cancel the caller keeps its original values.
    ''' </summary>
    Public Function ShowUI(ByRef sName As String, ByRef sURL As String) As Boolean
        Dim sDesc As String = String.Empty
        Try
            goGlobals.goIni.RestoreFormPosition(Me, Me.Location, Me.Size)

            txtLinkName.Text = sName
            txtLinkURL.Text = sURL

            Dim bOK As Boolean = (Me.ShowDialog() = System.Windows.Forms.DialogResult.OK)

            ' Runs whether the user confirmed or cancelled.
            goGlobals.goIni.SaveFormPosition(Me)

            If bOK Then
                sName = txtLinkName.Text.Trim
                sURL = txtLinkURL.Text.Trim
            End If

            Return bOK
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sDesc)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDesc, False)
            Err.Clear()
        End Try
    End Function

    Private Function ValidData() As Boolean

        ' check name
        If txtLinkName.Text.Trim.Length = 0 Then
            MsgBox(TL("Please, enter a valid name!"), MsgBoxStyle.Exclamation, TL("Invalid Name"))
            Return False
        End If

        ' check URL
        If txtLinkURL.Text.Trim.Length = 0 Then
            MsgBox(TL("Please, enter a valid Link URL!"), MsgBoxStyle.Exclamation, TL("Invalid LInk URL"))
            Return False
        End If

        Return True
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sDesc As String = String.Empty
        Try
            ' Leaving DialogResult unset keeps the dialog open so the user can correct the input.
            If Not ValidData() Then Exit Sub

            Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Exit Sub
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sDesc)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDesc, True)
            Err.Clear()
        End Try
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Research Link")

        lblLinkName.Text = TL("Name:")
        lblLinkURL.Text = TL("Link URL:")
        lblTip.Text = TL("Replace Symbol with {sym}")

        cmdCancel.Text = TL("&Cancel")
        cmdOK.Text = TL("&OK")
    End Sub

End Class
