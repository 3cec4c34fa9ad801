Option Explicit On
Imports DrasaDex

''' <summary>
''' Toolbar of three button-style check boxes that act as one exclusive choice of target.
''' mnTargetMode follows the checked box, or is enuNone when the user clears it.
''' </summary>
Friend Class frmTBDynamicTarget
    Inherits frmTBBase


    Private mnTargetMode As enuTargetMode
    ''' <summary>
    ''' TBName returns this value, so changing it changes the name frmTBBase sees.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Dynamic Profit"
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
    ''' The twelve SetPos calls are 3 buttons x 2 sizes x 2 orientations. Each button spans 2 cells,
    ''' so horizontal steps x by 2 (0, 2, 4) and vertical steps y the same way. Both sizes share one
    ''' layout.
    ''' </summary>
    Public Overrides Sub InitTBControls()
        'Set properties for all controls 'Make Transparent  
        MakeTransparent(chkTargetLong, ColorTranslator.FromWin32(&HFFFFFF)) 'RGB(255, 255, 255) to Long  
        MakeTransparent(chkTargetShort, ColorTranslator.FromWin32(&HFFFFFF)) 'RGB(255, 255, 255) to Long  
        MakeTransparent(chkTargetAuto, ColorTranslator.FromWin32(&HFFFFFF)) 'RGB(255, 255, 255) to Long  

        'SetPos 12 calls 
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, chkTargetLong, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, chkTargetShort, 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, chkTargetAuto, 4, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, chkTargetLong, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, chkTargetShort, 0, 2, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, chkTargetAuto, 0, 4, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, chkTargetLong, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, chkTargetShort, 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, chkTargetAuto, 4, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, chkTargetLong, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, chkTargetShort, 0, 2, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, chkTargetAuto, 0, 4, 2, 2)

        'Allow/Disallow 4 calls 
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        moToolBar.Allow(enuMode.GAME_MODE, "RTB")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")
    End Sub

    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        Dim ePrevMode As enuMode = goOTCallBack.Mode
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
    ''' Translated strings go into Tag; button Text is left untouched.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        'Localize Form  
        Me.chkTargetLong.Tag = TL("Draw a long target.")
        Me.chkTargetShort.Tag = TL("Draw a short target.")
        Me.chkTargetAuto.Tag = TL("Draw an automatic target.")
    End Sub

    ''' <summary>
    ''' This is the path for changes made by the program. It clears the boxes and checks only the
    ''' box for nTargetMode. Setting Checked raises no Click, so no handler runs and
    ''' DrawDynamicTarget is not called. For enuNone or any unlisted value all boxes stay clear, and
    ''' mnTargetMode still takes the value.
    ''' </summary>
    Private Sub UpdateUI(ByVal nTargetMode As enuTargetMode)
        mnTargetMode = nTargetMode
        Try
            Me.chkTargetLong.Checked = False
            Me.chkTargetShort.Checked = False
            Me.chkTargetAuto.Checked = False
            Select Case nTargetMode
                Case enuTargetMode.enuLong : Me.chkTargetLong.Checked = True
                Case enuTargetMode.enuShort : Me.chkTargetShort.Checked = True
                Case enuTargetMode.enuAuto : Me.chkTargetAuto.Checked = True
            End Select
        Finally

        End Try
        ' Refresh repaints the buttons at once so the new checked state shows straight away.
        HideFocus()
        Me.chkTargetLong.Refresh()
        Me.chkTargetShort.Refresh()
        Me.chkTargetAuto.Refresh()
    End Sub

    ''' <summary>
    ''' Reading returns the stored mode. Writing only updates the buttons through UpdateUI and draws
    ''' nothing.
    ''' </summary>
    Friend Property TargetMode() As enuTargetMode
        Get
            TargetMode = mnTargetMode
        End Get
        Set(ByVal Value As enuTargetMode)
            'To tell if user or program clicked 
            UpdateUI(Value)
        End Set
    End Property

    ''' <summary>
    ''' Click fires after the check box has toggled, so Checked = True means the user just turned
    ''' Long on. Clearing the other two keeps the choice exclusive, and setting Checked from code
    ''' raises no Click for them.
    ''' </summary>
    Private Sub chkTargetLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTargetLong.Click
        Const sFunctName As String = "chkTargetLong_Click"
        Dim sNatStack As String = String.Empty
        Try

            goMouse.Busy()
            If Me.chkTargetLong.Checked = True Then
                'GET FROM USER 
                mnTargetMode = enuTargetMode.enuLong
                chkTargetShort.Checked = False
                chkTargetAuto.Checked = False
                HideFocus()
            Else
                mnTargetMode = enuTargetMode.enuNone
                chkTargetLong.Checked = False
            End If
            ' This runs in both branches, so turning a button off passes enuNone.
            goToolbarExecute.DrawDynamicTarget(mnTargetMode)

            goMouse.Done()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                        "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNatStack, True)
        End Try
    End Sub

    Private Sub chkTargetShort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTargetShort.Click
        Const sFunctName As String = "chkTargetShort_Click"
        Dim sNatStack As String = String.Empty
        Try

            goMouse.Busy()
            If Me.chkTargetShort.Checked = True Then
                'GET FROM USER 
                mnTargetMode = enuTargetMode.enuShort
                chkTargetLong.Checked = False
                chkTargetAuto.Checked = False
                HideFocus()
            Else
                mnTargetMode = enuTargetMode.enuNone
                chkTargetShort.Checked = False
            End If
            goToolbarExecute.DrawDynamicTarget(mnTargetMode)

            goMouse.Done()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                         "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNatStack, True)
        End Try
    End Sub

    Private Sub chkTargetAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTargetAuto.Click
        Const sFunctName As String = "chkTargetAuto_Click"
        Dim sNatStack As String = String.Empty
        Try

            goMouse.Busy()
            If Me.chkTargetAuto.Checked = True Then
                'GET FROM USER 
                mnTargetMode = enuTargetMode.enuAuto
                chkTargetLong.Checked = False
                chkTargetShort.Checked = False
                HideFocus()
            Else
                mnTargetMode = enuTargetMode.enuNone
                chkTargetAuto.Checked = False
            End If
            goToolbarExecute.DrawDynamicTarget(mnTargetMode)

            goMouse.Done()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                         "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNatStack, True)
        End Try
    End Sub

    'END FORM EVENTS BELOW 
End Class
