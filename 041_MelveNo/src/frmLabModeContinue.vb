' Asks the user, in a modal dialog, whether to keep a Lab Mode session in progress or start a new
' one. The two button handlers only record the choice in mbContinue. ContinueSession shows the
' form and, once it closes with OK, hands that flag back through its ByRef argument. Its return
' value says whether the dialog was accepted at all, separately from which choice was made.
Imports DrasaDex

<ComClass("AF2C33FF-64E2-49C8-A9D8-B03FFFA1F985", "73BEDCAF-A474-448B-8227-776AEB30F11F")> Public Class frmLabModeContinue
    Inherits DrasaDex.frmBase

    ''' <summary>
    ''' Starts True, so the answer is continue unless New was clicked; whichever of the two buttons
    ''' was clicked last wins.
    ''' </summary>
    Private mbContinue As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Get User Options
    ''' </summary>
    Public Function ContinueSession(ByRef bContinue As Boolean) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            ' Any result other than OK returns False and leaves bContinue as the caller passed it.
            If Me.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Return False
            Else
                bContinue = mbContinue
                Return True
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Create New
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Dim sNativeInfo As String = String.Empty

        Try
            mbContinue = False

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Continue
    ''' </summary>
    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click
        Dim sNativeInfo As String = String.Empty

        Try
            mbContinue = True

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets each caption through TL so the dialog text follows the selected language.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Continue existing Lab Mode Session?")
        cmdCancel.Text = TL("&Cancel")
        cmdContinue.Text = TL("Continue")
        cmdNew.Text = TL("&New")
        lblMessage.Text = TL("You have a Lab Mode session in progress.\n\nStarting a new session will delete your previous results, and all the records in your current Lab Mode portfolio account.")
    End Sub
End Class
