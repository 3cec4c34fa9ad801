' Shows a toolbar for choosing the active strategy from a combo box and for opening the selected
' strategy for editing. InitTBControls lays out the controls and registers the toolbar for its
' modes. Initialize fills the list, and the Strategy property selects an entry by name. A change
' of selection goes through cmbStrategy_SelectedIndexChanged to goToolbarExecute. mnLastIndex and
' the combo's Tag keep the last valid choice and its text for the tooltip refresh.
Imports System.Runtime.InteropServices

Friend Class frmTBStrategy

  Inherits OTToolbars2016.frmTBBase

  ''' <summary>
  ''' Display text of entry 0, which Initialize always inserts first and which the Strategy setter
  ''' uses in place of an empty name.
  ''' </summary>
  Private Const ALLSTRATEGIES As String = "All Strategies"
  ''' <summary>
  ''' Index of the last accepted entry, used to undo a pick of a separator line.
  ''' </summary>
  Dim mnLastIndex As Integer

  Friend Shared TOOLBARNAME As String = "Strategies"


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

    MakeTransparent(Me.cmdEdit, System.Drawing.ColorTranslator.FromWin32(&HFF))

    ' Icon-only layout: the combo spans 0 to 9.8 and the edit button starts at 10.0. The label
    ' gets no position in this layout.
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, cmbStrategy, 0, 0, 9.8, 2.0)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, cmdEdit, 10.0, 0, 2.0, 2.0)

    ' Icon-and-text layout puts the label in front and shifts the combo to 4.4, which moves the
    ' button to 14.0.
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0.3, 4.4, 1.7)
    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, cmbStrategy, 4.4, 0, 9.4, 2.0)

    moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, cmdEdit, 14.0, 0, 2.0, 2.0)

    ' The toolbar is registered for all four modes, and ModeChange then restricts only the edit
    ' button.
    moToolBar.Allow(DrasaDex.enuMode.REAL_MODE, "TB")
    moToolBar.Allow(DrasaDex.enuMode.LAB_MODE, "TB")
    moToolBar.Allow(DrasaDex.enuMode.REMOTE_MODE, "TB")
    moToolBar.Allow(DrasaDex.enuMode.GAME_MODE, "TB")

  End Sub

  'Sync Menu Enabled with toolbar enabled
  Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)

    ' Only the combo and the edit button follow the menu state.
    cmbStrategy.Enabled = bEnabled
    cmdEdit.Enabled = bEnabled

  End Sub

  Public Overrides Sub ResizeTB()

  End Sub

  Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)

    MyBase.HideControl(oCtrl, bSkip)

  End Sub

  Public Overrides Sub ModeChange(ByVal nMode As DrasaDex.enuMode)

    ' Editing is only offered in real and lab modes.
    cmdEdit.Enabled = (nMode = DrasaDex.enuMode.REAL_MODE Or nMode = DrasaDex.enuMode.LAB_MODE)

  End Sub

  Protected Overrides Sub TranslateForm()
  End Sub
#End Region

#Region "Methods"
  ''' <summary>
  ''' Rebuilds the list below a leading All Strategies entry. It selects a case-insensitive match of
  ''' sDefaultStrategy when bSelectDefaultStrategy is set, and entry 0 otherwise.
  ''' </summary>
  Public Sub Initialize(ByVal asStrategies() As String, ByVal sDefaultStrategy As String, ByVal bSelectDefaultStrategy As Boolean)
    Dim i As Integer
    Dim nIndex As Integer = 0
    Dim nNewIndex As Integer

    cmbStrategy.Items.Clear()
    cmbStrategy.Items.Add(ALLSTRATEGIES)

    If asStrategies IsNot Nothing Then

      For i = 0 To asStrategies.Length - 1

        nNewIndex = cmbStrategy.Items.Add(asStrategies(i))

        If bSelectDefaultStrategy Then
          ' StrComp returns nonzero when the strings differ, so this test passes only for a
          ' non-empty default name.
          If StrComp("", sDefaultStrategy, CompareMethod.Text) Then
            If StrComp(asStrategies(i), sDefaultStrategy, CompareMethod.Text) = 0 Then
              nIndex = nNewIndex
            End If
          End If
        End If

      Next i

      ' With no match and a single strategy, that strategy is chosen: for {"A"}, nIndex goes from
      ' 0 to 1, skipping All Strategies.
      If nIndex = 0 And asStrategies.Length = 1 Then nIndex = 1

    End If

    ' After Clear the combo has no selection, so this assignment can raise SelectedIndexChanged,
    ' which switches the strategy.
    cmbStrategy.SelectedIndex = nIndex


    ' Record the accepted index and text once the selection is final.
    mnLastIndex = nIndex
    cmbStrategy.Tag = cmbStrategy.Text

    moToolBar.UpdateToolTips()

  End Sub
  Public Property Strategy() As String
    Get

      Strategy = cmbStrategy.Text

    End Get
    Set(ByVal Value As String)
      Dim i As Integer
      Dim nIndex As Integer = -1

      If Value = "" Then Value = ALLSTRATEGIES

      ' The search is case-insensitive. If no entry matches, the selection, mnLastIndex and Tag
      ' all stay unchanged.
      For i = 0 To cmbStrategy.Items.Count - 1

        If StrComp(cmbStrategy.Items(i), Value, CompareMethod.Text) = 0 Then
          cmbStrategy.SelectedIndex = i
          mnLastIndex = i
          cmbStrategy.Tag = cmbStrategy.Text
          moToolBar.UpdateToolTips()
          Exit Property
        End If

      Next i

    End Set
  End Property
  Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
    Dim sErrorDescription As String = String.Empty

    ' An exception is caught only when FilterNativeException accepts it, and that call also fills
    ' sErrorDescription with the native details added to the log.
    Try

      goToolbarExecute.StrategiesEditStrategy(cmbStrategy.Text)
      HideFocus()

    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)

      DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)

    End Try

  End Sub
  Private Sub cmbStrategy_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbStrategy.SelectedIndexChanged
    Dim sErrorDescription As String = String.Empty

    Try
      ' Entries beginning with eight dashes act as separators. Restoring mnLastIndex re-enters
      ' this handler with the previous entry, and no switch is made for the separator itself.
      If cmbStrategy.Text.StartsWith("--------") Then
        cmbStrategy.SelectedIndex = mnLastIndex
        Exit Sub
      Else
        mnLastIndex = cmbStrategy.SelectedIndex
      End If

      goToolbarExecute.StrategiesSwitchStrategy(cmbStrategy.Text)

      ' Tag and the tooltips change only after the switch call returns, so an exception leaves
      ' them on the old text.
      cmbStrategy.Tag = cmbStrategy.Text
      moToolBar.UpdateToolTips()
      HideFocus()

    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorDescription)

      DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)

    End Try

  End Sub

#End Region

End Class
