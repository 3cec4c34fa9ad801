Option Strict On
Option Explicit On
Imports DrasaDex

''' <summary>
''' Toolbar of two plain buttons: one draws a fulcrum and the other shows the fulcrum list. It keeps
''' no checked state between clicks.
''' </summary>
Friend Class frmTBFulcrum
    Inherits frmTBBase

    Friend Shared TOOLBARNAME As String = "Fulcrum"

    Public Sub New()
        InitializeComponent()
        '-----------------------------------------
        'Do not call TranslateForm() from this sub
        '-----------------------------------------
    End Sub

    'BASE TOOLBAR OVERRIDES BELOW 
    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    ''' <summary>
    ''' The eight SetPos calls are 2 buttons x 2 sizes x 2 orientations. The list button sits 2
    ''' cells right of the draw button (horizontal) or 2 cells below it (vertical).
    ''' </summary>
    Public Overrides Sub InitTBControls()
        'Set properties for all controls 'Make Transparent  
        MakeTransparent(cmdFulcrumDraw, ColorTranslator.FromWin32(&HFF)) 'RGB(255, 0, 0) to Long  
        MakeTransparent(cmdFulcrumList, ColorTranslator.FromWin32(&HFF)) 'RGB(255, 0, 0) to Long  

        'SetPos 8 calls 
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdFulcrumDraw, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdFulcrumList, 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdFulcrumDraw, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdFulcrumList, 0, 2, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdFulcrumDraw, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdFulcrumList, 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdFulcrumDraw, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdFulcrumList, 0, 2, 2, 2)

        'Allow/Disallow 4 calls 
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        moToolBar.Allow(enuMode.GAME_MODE, "RTB")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")
    End Sub

    ''' <summary>
    ''' Draw follows bEnabled alone. List also needs LAB_MODE, REAL_MODE or REMOTE_MODE, so it stays disabled
    ''' in GAME_MODE even though the toolbar is allowed in that mode.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        Dim ePrevMode As enuMode = goOTCallBack.Mode
        Me.cmdFulcrumDraw.Enabled = bEnabled
        Me.cmdFulcrumList.Enabled = bEnabled And (ePrevMode = enuMode.LAB_MODE Or ePrevMode = enuMode.REAL_MODE Or ePrevMode = enuMode.REMOTE_MODE)
    End Sub

    Public Overrides Sub ResizeTB()
        'This procedure is called in response to Screen.Resize or Me.Resize (Form Level)  
    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)
        'Called from Base.HideControl()  
        'N.B. When oCtrl is Nothing the bSkip parameter lets you skip that control or do 
        'additional processing before/after you call MyBase.HideControl(oCtrl, bSkip) 
        'This allows you to save state or resize the contents of the form before resizing the form  
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As enuMode)
    End Sub

    ''' <summary>
    ''' Translated strings are stored in Tag; button Text is not changed.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        cmdFulcrumDraw.Tag = TL("Draw a fulcrum.")
        cmdFulcrumList.Tag = TL("Display the fulcrum list.")
    End Sub


    'END FORM EVENTS BELOW 
    Private Sub cmdFulcrumDraw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFulcrumDraw.Click
        Const sFunctName As String = "cmdFulcrumDraw_Click"
        Dim sNatStack As String = String.Empty
        Try

            ' HideFocus runs only if DrawCommand returns without throwing.
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawFulcrum)
            HideFocus()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            ' This runs only when FilterNativeException accepts the exception; other exceptions
            ' propagate.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNatStack, True)
        End Try
    End Sub

    Private Sub cmdFulcrumList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFulcrumList.Click
        Const sFunctName As String = "cmdFulcrumList_Click"
        Dim sNatStack As String = String.Empty
        Try

            goToolbarExecute.ViewFulcrumList()
            HideFocus()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNatStack, True)
        End Try
    End Sub

End Class
