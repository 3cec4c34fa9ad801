' Shows a toolbar for choosing a trade scope and whether it applies per symbol or globally, with
' buttons that open the chart options and the trade scope editor. Initialize lists the enabled
' .otd files from the application's TradeScope folder after a leading None entry. The TradeScope
' property selects an entry by name. Changes to the combo and to optSymbol both reach one handler,
' which passes the option state and the scope name together to
' goToolbarExecute.TradeScopesSwitchTradeScope. mnLastIndex and the combo's Tag track the accepted
' entry for the tooltips.
Imports System.Runtime.InteropServices

Friend Class frmTBTradeScope

  Inherits OTToolbars2016.frmTBBase

  ''' <summary>
  ''' Index of the last accepted entry. Initialize leaves it at -1 when it falls back to None.
  ''' </summary>
  Dim mnLastIndex As Integer

  Friend Shared TOOLBARNAME As String = "TradeScope"


  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub

#Region "Interface"

  'Toolbar Name
  Public Overrides ReadOnly Property TBName() As String
    Get
      TBName = TOOLBARNAME
    End Get
  End Property

  'Layout Controls
  Public Overrides Sub InitTBControls()

    SetDescriptionLabel(lblDescription)

    Me.MakeTransparent(Me.cmdEdit, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
    MakeTransparent(Me.cmdTemplates, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))

    ' Icon-only layout: the combo spans 0 to 9.3, followed by the two options and the edit and
    ' templates buttons from 11.6 to 20.0.
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, cmbTradeScope, 0.0, 0, 9.3, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, optSymbol, 11.6, 0.3, 2.0, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, optGlobal, 13.6, 0.3, 2.0, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, cmdEdit, 16.0, 0, 2.0, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, cmdTemplates, 18.0, 0, 2.0, 2.0)

    ' Icon-and-text layout adds the label in the first 2.4 units, starts the combo at 2.2 and
    ' widens the options from 2.0 to 9.4.
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0.3, 2.4, 1.7)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, cmbTradeScope, 2.2, 0, 9.3, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, optSymbol, 11.6, 0.3, 9.4, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, optGlobal, 13.6, 0.3, 9.4, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, cmdEdit, 16.0, 0, 2.0, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, cmdTemplates, 18.0, 0, 2.0, 2.0)

    ' The toolbar is registered for all four modes, and ModeChange restricts only the edit button.
    moToolBar.Allow(DrasaDex.enuMode.REAL_MODE, "TB")
    moToolBar.Allow(DrasaDex.enuMode.LAB_MODE, "TB")
    moToolBar.Allow(DrasaDex.enuMode.REMOTE_MODE, "TB")
    moToolBar.Allow(DrasaDex.enuMode.GAME_MODE, "TB")

  End Sub

  'Sync Menu Enabled with toolbar enabled
  Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)

    ' cmdTemplates and the two options are not touched here.
    cmbTradeScope.Enabled = bEnabled
    cmdEdit.Enabled = bEnabled

  End Sub

  Public Overrides Sub ResizeTB()

  End Sub

  Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)

    MyBase.HideControl(oCtrl, bSkip)

  End Sub

  Public Overrides Sub ModeChange(ByVal nMode As DrasaDex.enuMode)

    cmdEdit.Enabled = (nMode = DrasaDex.enuMode.REAL_MODE Or nMode = DrasaDex.enuMode.LAB_MODE)

  End Sub

  Protected Overrides Sub TranslateForm()
  End Sub
#End Region

#Region "Methods"
  ''' <summary>
  ''' Rebuilds the scope list and its selection. With bSelectDefaultScope set, the current combo
  ''' text replaces sDefaultScope and the options keep their state. Otherwise sDefaultScope is
  ''' matched and bSymbol sets the options.
  ''' </summary>
  Public Sub Initialize(ByVal sDefaultScope As String, ByVal bSelectDefaultScope As Boolean, ByVal bSymbol As Boolean)
    Dim asFiles() As String
    Dim i As Integer
    Dim nNewIndex As Integer
    Dim nIndex As Integer = -1
    Dim sTradeScope As String
    Dim oScope As OTVotingEngine2016.CTradeScope
    Dim sPath As String

    'Get Current TradeScope from toolbar if we are instructed to do so...
    If bSelectDefaultScope Then sDefaultScope = cmbTradeScope.Text

    ' The current text must be read before this Clear empties the list, or the previous choice
    ' would be lost.
    cmbTradeScope.Items.Clear()

    cmbTradeScope.Items.Add("None")

    sPath = OTUtility2016.modAppUtils.AppPath & "\TradeScope\"

    If System.IO.Directory.Exists(sPath) = True Then

      ' Each file name without its extension names a scope. A scope is listed only if its loaded
      ' settings report it enabled, so disabled files neither appear nor match the default.
      asFiles = System.IO.Directory.GetFiles(sPath, "*.otd")

      If asFiles IsNot Nothing Then
        For i = 0 To asFiles.Length - 1
          sTradeScope = System.IO.Path.GetFileNameWithoutExtension(asFiles(i))

          oScope = New OTVotingEngine2016.CTradeScope(System.IO.Path.GetFileNameWithoutExtension(asFiles(i)), "", False)
          oScope.LoadSettings()

          If oScope.Enabled = True Then
            nNewIndex = cmbTradeScope.Items.Add(sTradeScope)
            ' The match is case-insensitive, and if several names match, the last one wins.
            If StrComp(sTradeScope, sDefaultScope, CompareMethod.Text) = 0 Then
              nIndex = nNewIndex
            End If
          End If

        Next i
      End If

    End If

    'Select the Default Scope
    If nIndex >= 0 Then
      cmbTradeScope.SelectedIndex = nIndex
    Else
      ' With no enabled match or no folder, the selection falls back to None. For example, a
      ' default of "Old" whose file is disabled leaves nIndex at -1.
      cmbTradeScope.SelectedItem = "None"
    End If

    mnLastIndex = nIndex
    cmbTradeScope.Tag = cmbTradeScope.Text
    moToolBar.UpdateToolTips()

    'Get Current Scope Mode (Symbol/Global) from toolbar if we are instructed to do so...
    If bSelectDefaultScope = False Then
      optSymbol.Checked = bSymbol
      optGlobal.Checked = Not bSymbol
    End If

  End Sub
  Public Property TradeScope() As String
    Get

      TradeScope = cmbTradeScope.Text

    End Get
    Set(ByVal Value As String)
      Dim i As Integer
      Dim nIndex As Integer = -1

      ' An empty name selects None, and a name that matches nothing leaves the selection,
      ' mnLastIndex and Tag unchanged.
      If Value = "" Then Value = "None"

      For i = 0 To cmbTradeScope.Items.Count - 1

        If StrComp(cmbTradeScope.Items(i), Value, CompareMethod.Text) = 0 Then
          cmbTradeScope.SelectedIndex = i
          mnLastIndex = i
          cmbTradeScope.Tag = cmbTradeScope.Text
          moToolBar.UpdateToolTips()
          Exit Property
        End If

      Next i

    End Set
  End Property

  Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
    Dim sErrorDescription As String = String.Empty

    ' An exception is caught only when FilterNativeException accepts it after writing the native
    ' details into sErrorDescription for the log.
    Try
      ' The tab name is stored under frmChartOptions/CurrentTab before ViewChartOptions runs, so
      ' it is already saved when that view opens.
      goIni.SaveData("frmChartOptions", "CurrentTab", "tabTradeScopes")
      goToolbarExecute.ViewChartOptions()
      HideFocus()
    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)

      DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)

    End Try

  End Sub

  Private Sub cmdTemplates_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTemplates.Click
    Dim sErrorDescription As String = String.Empty

    Try

      ' Opens the editor without passing the selected scope.
      goToolbarExecute.TradeScopesEditTradeScope()
      HideFocus()

    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)

      DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)

    End Try

  End Sub
  ''' <summary>
  ''' Runs for both combo changes and optSymbol toggles, so each switch sends the current option and
  ''' scope name together. Unlike the strategy toolbar, there is no separator check.
  ''' </summary>
  Private Sub cmbTradeScope_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTradeScope.SelectedIndexChanged, optSymbol.CheckedChanged
    Dim sErrorDescription As String = String.Empty

    Try
      ' Skip while the combo shows no text, such as when nothing is selected.
      If cmbTradeScope.Text.Length = 0 Then Exit Sub

      mnLastIndex = cmbTradeScope.SelectedIndex

      goToolbarExecute.TradeScopesSwitchTradeScope(optSymbol.Checked, cmbTradeScope.Text)

      cmbTradeScope.Tag = cmbTradeScope.Text
      ' The tooltip refresh is skipped while moToolBar is Nothing.
      If Not (moToolBar Is Nothing) Then moToolBar.UpdateToolTips()
      HideFocus()

    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)

      DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)

    End Try

  End Sub
#End Region

End Class
