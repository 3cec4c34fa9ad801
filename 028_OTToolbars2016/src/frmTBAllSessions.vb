Imports DrasaDex
Imports OTUtility2016

''' -----------------------------------------------------------------------------
''' <summary>
''' Toolbar holding the check box used to view all sessions.
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Friend Class frmTBAllSessions

    ''' ********************************************************************************
    '''  Class Declaration
    ''' ********************************************************************************
#Region "Class Declarations"
    Inherits frmTBBase

    ''' <summary>
    ''' TBName returns this fixed string, while the caption the user sees is translated separately
    ''' in TranslateForm.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "All Sessions" ' Do not translate this

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property
#End Region

#Region "Class Overrides - Allows custom controls per toolbar - all OPTIONAL"

    'This must be redeclared in all children
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Override positioning the toolbar controls and setting the allowed modes.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Overrides Sub InitTBControls()

        'TB_ICON_ONLY'

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, chkAllSessions, 0, 0, 2, 2)

        'TB_ICON_TEXT'

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, chkAllSessions, 0, 0, 2, 2)

        ' Realtime is the only mode this toolbar is allowed in.
        moToolBar.Allow(enuMode.REAL_MODE, "TB")

    End Sub


    ''' <summary>
    ''' Setting Checked here raises CheckStateChanged, which the guard in that handler turns into a
    ''' no-op.
    ''' </summary>
    Private Sub frmTBAllSessions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''' For error handling
        Dim nLastError As String = String.Empty

        Try

            ' Update the show only options for the current session..
            chkAllSessions.Checked = goGlobals.AllSessions

            Exit Sub


            ' Do error handling
        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), nLastError)

            ' Exceptions rejected by FilterNativeException are not caught here and leave the Load
            ' handler.
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & nLastError, True)

        End Try

    End Sub

    ''*****************************************************8
    ''' ' Routine   : TranslateForm
    ''' ' Purpose   : This routine takes all the keys with a Key ("Text") and
    ''' '             translates to the current set Localization language.  It
    ''' '             will translate all controls objects within this form and
    ''' '             also the toolbar tooltips/texts.
    ''' '******************************************************************8
    Protected Overrides Sub TranslateForm()

        ' Unlike the designer default, this key has no trailing space.
        chkAllSessions.Text = TL("View All Sessions")
    End Sub
    ''Purpose   : Event when needed for changes.
    Private Sub chkAllSessions_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllSessions.CheckStateChanged
        ''' For error handling
        Dim nLastError As String = String.Empty

        Try

            ' When the box already matches the global setting, nothing is sent. This covers the
            ' change raised by Load, so syncing the box never calls UpdateAllSessions.
            If chkAllSessions.Checked = goGlobals.AllSessions Then Exit Sub

            ' Update the show only options for the current session..
            goToolbarExecute.UpdateAllSessions(chkAllSessions.Checked)

            'Hide Focus Rectangle
            Call HideFocus()

            Exit Sub

            ' Do error handling
        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), nLastError)

            ' HideFocus is skipped when UpdateAllSessions throws.
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & nLastError, True)

        End Try

    End Sub

#End Region

End Class
