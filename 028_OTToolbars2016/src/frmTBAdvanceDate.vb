Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Form
Imports OTUtility2016.modErrorHandling
Imports DrasaDex
Imports DrasaDex.modOTError
Imports DrasaDex.modLocalize
Partial Friend Class frmTBAdvanceDate
    Inherits frmTBBase
    ''' <summary>
    ''' TBName returns this field, and since it is Shared it is common to every instance.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Date Advance"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property
    Public Overrides Sub InitTBControls()

        MakeTransparent(cmdAdvance, ColorTranslator.FromWin32(12632256))
        SetDescriptionLabel(lblDescription)
        'Micro
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, txtDate, 0, 0, 9, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdAdvance, 9, 0, 2, 2)
        'Mini
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0.3, 3, 1.7)
        ' Each layout places its controls end to end. The text layout adds the 3-wide label and
        ' shifts the date box to 3 and the button to 12.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, txtDate, 3, 0, 9, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdAdvance, 12, 0, 2, 2)

        ' The toolbar is offered in both online (Real) and offline (Lab) modes.
        moToolBar.Allow(enuMode.REAL_MODE, "TB")
        moToolBar.Allow(enuMode.LAB_MODE, "TB")
    End Sub

    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)

        ' Only the button follows menu state; the date box is left as it is.
        cmdAdvance.Enabled = bEnabled
    End Sub

    ' on a resize event, call this function to resize & reposition
    ' the non-'standard' set of toolbar controls
    Public Overrides Sub ResizeTB()
    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)


    End Sub

    ' the ModeChange event is called through this function if a toolbar is
    ' owned.  Enable/disable controls according to the mode (online vs reduced)
    Public Overrides Sub ModeChange(ByVal nMode As enuMode)

    End Sub


    Protected Overrides Sub TranslateForm()

        lblDescription.Text = TL("Date:")
        txtDate.Tag = TL("Simulation date/time")
        cmdAdvance.Tag = TL("Advance to the next bar")

    End Sub

    Public Sub SetDate(ByVal sDate As String)
        txtDate.Text = sDate
    End Sub

    Public Sub Enable(ByVal bEnable As Boolean)
        ' The designer creates the date box disabled, so this is where it gets enabled.
        txtDate.Enabled = bEnable
        cmdAdvance.Enabled = bEnable

    End Sub

    Private Sub cmdAdvance_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdvance.Click

        Static mbInit As Boolean
        Dim sEH As String = String.Empty
        Try

            ' The Static flag blocks re-entry: a click arriving while AdvanceDate is still running
            ' is ignored. It is cleared in Finally, so a throwing AdvanceDate does not leave the
            ' button dead.
            If mbInit Then Exit Sub
            mbInit = True
            Try

                goToolbarExecute.AdvanceDate()

            Finally
                mbInit = False
            End Try

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEH)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, True)
        End Try

    End Sub



End Class
