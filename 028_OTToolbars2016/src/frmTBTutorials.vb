' Shows a tutorials toolbar whose button launches a tutorial program stored under the application
' folder. InitTBControls gives the small button three layouts and the wide button only the
' horizontal icon-and-text layout, and registers a permission string per mode. Both buttons run
' the same steps on click: launch the program if the file exists, otherwise ask whether to open
' the download page, then call HideFocus.
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016

Friend Class frmTBTutorials

    Public Sub New()
        ' The designer-built buttons exist only after InitializeComponent returns.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Friend Shared TOOLBARNAME As String = "Tutorials"

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()

        ' Both button images are passed the same color to MakeTransparent before layout.
        MakeTransparent(Me.cmdEducationSmall, System.Drawing.ColorTranslator.FromWin32(16777215))
        MakeTransparent(Me.cmdEducationLarge, System.Drawing.ColorTranslator.FromWin32(16777215))

        'Set toolbar layout
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdEducationSmall, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdEducationSmall, 0, 0, 2, 2)

        ' Only horizontal icon-and-text uses the 6.5-wide large button; vertical icon-and-text
        ' falls back to the 2x2 small button, so the large button has no position there.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdEducationLarge, 0, 0, 6.5, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdEducationSmall, 0, 0, 2, 2)

        'INIT PERMISSIONS
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        ' Game mode gets a shorter permission string than the other three modes.
        moToolBar.Allow(enuMode.GAME_MODE, "T")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")

    End Sub

    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        cmdEducationSmall.Enabled = bEnabled
        cmdEducationLarge.Enabled = bEnabled
    End Sub

    Public Overrides Sub ResizeTB()

    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As enuMode)

    End Sub

    Protected Overrides Sub TranslateForm()

        ' Both buttons get the same translated tag because they perform the same action.
        cmdEducationLarge.Tag = TL("View tutorials.")
        cmdEducationSmall.Tag = TL("View tutorials.")

    End Sub

    ''' <summary>
    ''' Appended directly to AppPath(), so its leading backslash supplies the separator.
    ''' </summary>
    Private TUTORIALSFLASHPATH As String = "\Tutorials\Education_Series.exe"

    Private Sub cmdEducationSmall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEducationSmall.Click
        Dim sNativeInfo As String = String.Empty
        Try
            ' The path is rebuilt and checked on each click, so a tutorial file added while the
            ' toolbar is open is found on the next click.
            Dim TutorPath As String = AppPath() & TUTORIALSFLASHPATH

            If System.IO.File.Exists(TutorPath) Then
                ' Wait is False, so the handler returns at once while the tutorial runs as its own
                ' process.
                Shell(TutorPath, AppWinStyle.NormalFocus, False)
            Else
                ' On Cancel nothing happens; on OK the download page is opened through
                ' Process.Start.
                If MessageBox.Show("The tutorials cannot be found.  Click 'Ok' to download.", "Tutorials missing", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                    System.Diagnostics.Process.Start("http://www.downloads.example/downloads.asp?DownloadCode=4")
                End If
            End If
            ' Runs after either branch, whether the program was launched or the prompt was shown.
            Call HideFocus()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

            ' The filter runs before unwinding, so the native exception pointers still refer to
            ' this exception when they are logged.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Repeats cmdEducationSmall_Click step for step, so a change to either handler has to be made
    ''' in both.
    ''' </summary>
    Private Sub cmdEducationLarge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEducationLarge.Click
        Dim sNativeInfo As String = String.Empty
        Try
            Dim TutorPath As String = AppPath() & TUTORIALSFLASHPATH

            If System.IO.File.Exists(TutorPath) Then
                Shell(TutorPath, AppWinStyle.NormalFocus, False)
            Else
                If MessageBox.Show("The tutorials cannot be found.  Click 'Ok' to download.", "Tutorials missing", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                    System.Diagnostics.Process.Start("http://www.downloads.example/downloads.asp?DownloadCode=4")
                End If
            End If
            Call HideFocus()
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

End Class
