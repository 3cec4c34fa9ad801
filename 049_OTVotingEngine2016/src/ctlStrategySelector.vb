' Shows the strategy files in the application's Strategies folder in a grid with an Enabled
' checkbox, and applies the user's enable and disable choices to a CStrategyManager. Initialize
' must run first: it stores the manager and profile, then LoadStrategies fills both the DataTable
' bound to the grid and mColStrategies, a sorted map from name to enabled flag that is kept in
' step with the Enabled column. EditStrategy opens the editor for a strategy or for the voting
' settings, then reloads the list and restores the enabled flags. Dirty compares the grid with
' what the manager has loaded, and SaveSettings loads, compiles or removes strategies to match the
' grid.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1TrueDBGrid
Imports System.Windows.Forms
Imports System.IO
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
Imports VB6 = DrasaDex.Compatibility.VB6
Imports ADODB
Public Class ctlStrategySelector
    Inherits DrasaDex.ctlBase

    ''' <summary>
    ''' Raised on mouse-up over a grid row, after that row has been selected, so handlers can read
    ''' SelectedStrategy.
    ''' </summary>
    Public Event SelectedStrategyChanged()

    ''' <summary>
    ''' Strategy files whose base name is longer than this are left out of the list when it loads.
    ''' </summary>
    Public Const MAX_STRATEGY_LEN As Integer = 34

    Dim moStrategyTable As DataTable
    Dim moVote As CStrategyManager
    Dim msProfilePath As String
    Dim msProfileName As String
    ''' <summary>
    ''' Set when a strategy edit reports changes or changes its time frames, and cleared by
    ''' SaveSettings.
    ''' </summary>
    Dim mbDirty As Boolean
    ''' <summary>
    ''' Accumulates the result of the voting settings editor, which EditStrategy opens when it gets
    ''' an empty name; SaveSettings does not clear it.
    ''' </summary>
    Dim mbSVDirty As Boolean     'strategy voting specific
    ''' <summary>
    ''' Maps each listed strategy name to its enabled flag, sorted by name, so IsStrategyEnabled and
    ''' GetStrategies can answer without reading the grid.
    ''' </summary>
    Dim mColStrategies As New SortedList(Of String, Boolean)

    Public Sub New()

        InitializeComponent()

        ' Column order matters: the rest of the class reads column 0 as Enabled and column 1 as
        ' the strategy name by index, because the column captions are translated.
        moStrategyTable = New DataTable
        moStrategyTable.Columns.Add(TL("Enabled"), System.Type.GetType("System.Boolean"))
        moStrategyTable.Columns.Add(TL("Strategy"), System.Type.GetType("System.String"))
        moStrategyTable.Columns.Add(TL("Type"), System.Type.GetType("System.String"))
        moStrategyTable.Columns.Add(TL("Optimized"), System.Type.GetType("System.String"))
        moStrategyTable.Columns.Add(TL("Mechanical"), System.Type.GetType("System.String"))

        tdbStrategies.Columns.RemoveAt(2)
        tdbStrategies.AllowSort = True
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.cmdDelete.Text = TL("&Delete")
        Me.cmdStrategyVoting.Text = TL("&Strategy Voting")
        Me.cmdNew.Text = TL("&New")
        Me.cmdEdit.Text = TL("&Edit")
    End Sub

    ''' <summary>
    ''' The profile name is passed to every settings editor; the manager is the only link to loaded
    ''' strategies, so it must be set before any other member runs.
    ''' </summary>
    Public Sub Initialize(ByVal sProfilePath As String, ByVal sProfileName As String, ByVal oVote As CStrategyManager)

        moVote = oVote
        msProfilePath = sProfilePath
        msProfileName = sProfileName

        Call LoadStrategies(sProfilePath)

        Call Translate()
        cmdDelete.Visible = False
        cmdStrategyVoting.Visible = False
        cmdNew.Visible = False
        cmdEdit.Visible = False

        ' The buttons are hidden, so the grid is stretched to fill almost the whole control.
        tdbStrategies.Height = Me.Height - 6
    End Sub

    Friend Sub Translate()

        cmdDelete.Text = TL("&Delete")
        cmdStrategyVoting.Text = TL("&Strategy Voting")
        cmdNew.Text = TL("&New")
        cmdEdit.Text = TL("&Edit")

    End Sub

    Private Sub cmdStrategyVoting_Click(sender As Object, e As EventArgs) Handles cmdStrategyVoting.Click
        Dim sNativeStack As String = String.Empty
        Try

            EditStrategy("")

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbStrategies_AfterSort(sender As Object, e As C1.Win.C1TrueDBGrid.FilterEventArgs) Handles tdbStrategies.AfterSort
        Dim sNativeStack As String = String.Empty
        Try

            ' After a sort, the selection is reset to the first displayed row so it does not point
            ' at a row that has moved.
            Call SelectRow(0)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbStrategies_MouseDown(sender As Object, e As MouseEventArgs) Handles tdbStrategies.MouseDown
        Dim sNativeStack As String = String.Empty
        Try

            ' RowContaining returns -1 when the pointer is below the last row or outside the rows,
            ' and such clicks are ignored.
            If tdbStrategies.RowContaining(e.Y) > -1 Then
                Call SelectRow(tdbStrategies.RowContaining(e.Y))
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbStrategies_MouseUp(sender As Object, e As MouseEventArgs) Handles tdbStrategies.MouseUp
        Dim sNativeStack As String = String.Empty
        Try

            If tdbStrategies.RowContaining(e.Y) > -1 Then
                Call SelectRow(tdbStrategies.RowContaining(e.Y))
                RaiseEvent SelectedStrategyChanged()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub LoadStrategies(ByVal sProfilePath As String)
        Dim sStrategy As String
        Dim sStrategyName As String
        Dim tStrategies() As TypeStrategyRecord
        Dim oRS As DataRow

        ' The extension check below keeps only names whose extension is exactly .ots, ignoring
        ' case, even if Dir also returns other names.
        sStrategy = Dir(AppPath() & "\Strategies\" & "*.ots")

        ' Reloading resets every Enabled flag to False in both the table and mColStrategies, so
        ' callers that need the previous choices must reapply them, as EditStrategy does.
        moStrategyTable.Rows.Clear()

        mColStrategies.Clear()

        Do While Len(sStrategy) > 0
            If StrComp(Path.GetExtension(sStrategy), ".ots", CompareMethod.Text) = 0 Then
                sStrategyName = Path.GetFileNameWithoutExtension(sStrategy)
                If Len(sStrategyName) <= MAX_STRATEGY_LEN Then
                    mColStrategies.Add(sStrategyName, False)
                End If
            End If
            sStrategy = Dir()
        Loop
        'add DB strategies also
        moVote.GetStrategiesInfo(tStrategies, False)

        ' The rows follow the sorted key order of mColStrategies. The Type, Optimized and
        ' Mechanical cells are filled only for names the manager reports, so other names keep null
        ' cells there.
        For lIndex As Integer = 0 To mColStrategies.Count - 1
            oRS = moStrategyTable.NewRow

            oRS(0) = False
            oRS(1) = mColStrategies.Keys(lIndex)

            If Not tStrategies Is Nothing Then
                For lIndex2 As Integer = 0 To tStrategies.Length - 1
                    If tStrategies(lIndex2).sName = mColStrategies.Keys(lIndex) Then
                        ' For example, a record with bMechanicalExits True and bNonOptimized False
                        ' gives Type "SE" and Optimized "Opt".
                        oRS(2) = CStr(IIf(tStrategies(lIndex2).bMechanicalExits, "SE", "MR"))

                        oRS(3) = CStr(IIf(tStrategies(lIndex2).bNonOptimized, "", "Opt"))

                        oRS(4) = CStr(IIf(moVote.IsMechanicalStrategy(AppPath() & "\Strategies\" & tStrategies(lIndex2).sName & ".ots"), "Mech", ""))
                        Exit For
                    End If
                Next
            End If

            moStrategyTable.Rows.Add(oRS)
        Next lIndex

        tdbStrategies.SetDataBinding(moStrategyTable, "", True)

        If moStrategyTable.Rows.Count > 0 Then
            Call SelectRow(0)
        End If

    End Sub

    Public Sub EditSelectedStrategy()
        Dim sStrategy As String

        sStrategy = SelectedStrategy()

        ' Saving first brings the manager's loaded strategies in line with the checkboxes, which
        ' decides which branch EditStrategy takes.
        Call SaveSettings()

        If sStrategy <> "" Then
            EditStrategy(sStrategy)
        End If
    End Sub

    Private Sub EditStrategy(ByVal sStrategy As String)
        Dim oStrategy As CStrategyBlockBase
        Dim bDirty As Boolean
        Dim sStrategyFilePath As String

        If sStrategy = "" Then
            ' An empty name opens the strategy voting settings instead of a single strategy's
            ' settings.
            mbSVDirty = mbSVDirty Or moVote.EditSettings(msProfileName, "", Nothing)
        Else

            If moVote.StrategyLoaded(sStrategy) Then
                oStrategy = moVote.Strategy(sStrategy)
                sStrategyFilePath = AppPath() & "\Strategies\" & sStrategy & ".ots"
                ' The time frame description is captured before editing so a change can be
                ' detected even when the editor reports no changes.
                Dim sTimeFrameString As String = moVote.GetTimeFrameDescription(sStrategy)
                bDirty = oStrategy.EditSettings(msProfileName, sStrategyFilePath, Nothing)
                moVote.SaveStrategyTimeFrames(oStrategy)

                If sTimeFrameString <> moVote.GetTimeFrameDescription(sStrategy) Then
                    'must get new signals after changes to strategy time frames
                    'if the user doesn't choose enable this strategy then we should have
                    'some kind of message.
                    moVote.KillSignalQueries()
                    moVote.StrategyManagerSettingsDate = Now()
                    bDirty = True
                End If
            Else
                ' The strategy is not loaded, so a temporary CStrategyMain is built from the file
                ' only for editing and disposed right after its time frames are saved.
                oStrategy = New CStrategyMain
                sStrategyFilePath = AppPath() & "\Strategies\" & sStrategy & ".ots"
                moVote.InitStrategy(oStrategy, sStrategyFilePath)
                bDirty = oStrategy.EditSettings(msProfileName, sStrategyFilePath, Nothing)
                moVote.SaveStrategyTimeFrames(oStrategy)
                CType(oStrategy, CStrategyMain).Dispose()
            End If

            If sStrategy <> "" Then
                ' The enabled names are collected before LoadStrategies clears them, then
                ' reapplied, and the edited strategy is selected again.
                Dim oEnabled As New List(Of String)
                For Each oRow As DataRow In moStrategyTable.Rows
                    If CBool(oRow(0)) Then oEnabled.Add(CStr(oRow(1)))
                Next
                LoadStrategies(msProfilePath)
                For Each sName As String In oEnabled
                    EnableStrategy(sName, True)
                Next
                SelectStrategy(sStrategy)
            End If
            mbDirty = mbDirty Or bDirty
        End If

    End Sub

    ''' <summary>
    ''' Updates only the checkboxes and mColStrategies; the manager changes only when SaveSettings
    ''' runs.
    ''' </summary>
    Public Sub DisableAllStrategies()
        Dim sStrategy As String

        For lIndex As Integer = 0 To moStrategyTable.Rows.Count - 1
            moStrategyTable.Rows(lIndex)(0) = False
            sStrategy = moStrategyTable.Rows(lIndex)(1)
            If mColStrategies.ContainsKey(sStrategy) Then
                mColStrategies(sStrategy) = False
            End If
        Next lIndex

    End Sub

    Public Sub EnableStrategy(ByVal sStrategy As String, ByVal bEnable As Boolean)
        Dim sEnabled As String

        ' Every row with a matching name is updated; a name that is not listed leaves everything
        ' unchanged.
        For lIndex As Integer = 0 To moStrategyTable.Rows.Count - 1
            If moStrategyTable.Rows(lIndex)(1) = sStrategy Then
                moStrategyTable.Rows(lIndex)(0) = bEnable
                sEnabled = moStrategyTable.Rows(lIndex)(1)
                If mColStrategies.ContainsKey(sEnabled) Then
                    mColStrategies(sEnabled) = bEnable
                End If

            End If
        Next lIndex

    End Sub

    ''' <summary>
    ''' Deletes only the first matching row in the table; mColStrategies keeps its entry for that
    ''' name.
    ''' </summary>
    Public Sub RemoveStrategy(ByVal sStrategy As String)
        For lIndex As Integer = 0 To moStrategyTable.Rows.Count - 1
            If moStrategyTable.Rows(lIndex)(1) = sStrategy Then
                moStrategyTable.Rows(lIndex).Delete()
                Exit For
            End If
        Next lIndex

    End Sub

    Private Sub SelectStrategy(ByVal sStrategy As String)
        For lIndex As Integer = 0 To moStrategyTable.Rows.Count - 1
            If moStrategyTable.Rows(lIndex)(1) = sStrategy Then
                Call SelectRow(lIndex)
            End If
        Next lIndex
    End Sub

    Public Function SelectedStrategy() As String
        Return SelectedStrategy(False)
    End Function

    ''' <summary>
    ''' Uses the first selected grid row, or row 0 when nothing is selected. Reading the selection
    ''' also copies that row's checkbox into mColStrategies, adding the name when it is missing.
    ''' </summary>
    Public Function SelectedStrategy(ByRef bEnabled As Boolean) As String
        Dim lRow As Integer
        Dim sSelectedStrategy As String

        If tdbStrategies.SelectedRows.Count = 0 Then lRow = 0 Else lRow = tdbStrategies.SelectedRows(0)

        sSelectedStrategy = CStr(tdbStrategies(lRow, 1))
        bEnabled = tdbStrategies(lRow, 0)

        If mColStrategies.ContainsKey(sSelectedStrategy) Then
            mColStrategies(sSelectedStrategy) = tdbStrategies(lRow, 0)
        Else
            mColStrategies.Add(sSelectedStrategy, tdbStrategies(lRow, 0))
        End If

        Return sSelectedStrategy

    End Function

    Friend ReadOnly Property Dirty() As Boolean
        Get
            Dim bEnabled As Boolean
            Dim bLoaded As Boolean

            If mbDirty Or mbSVDirty Then Return True

            ' A row is pending when its checkbox differs from whether the manager has it loaded,
            ' for example a checked strategy that is not loaded yet.
            For lIndex As Integer = 0 To moStrategyTable.Rows.Count - 1
                bLoaded = moVote.StrategyLoaded(moStrategyTable.Rows(lIndex).Item(1))
                bEnabled = moStrategyTable.Rows(lIndex)(0)

                If bLoaded <> bEnabled Then
                    Return True
                End If
            Next lIndex

            ' The checkbox disables analysis, so a pending change exists when it matches the
            ' current state: checked while analysis is enabled, or unchecked while it is disabled.
            Return chkDisableAnalysis.Checked = moVote.IsAnalysisEnabled
        End Get
    End Property

    Friend ReadOnly Property StrategyVotingDirty() As Boolean
        Get
            Return mbSVDirty
        End Get
    End Property

    Public Sub SaveSettings()
        Dim bEnabled As Boolean
        Dim bLoaded As Boolean
        Dim sStrategy As String
        Dim sStrategyFilePath As String

        ' Dirty is checked before the loop because the loop changes the loaded state that Dirty
        ' compares against.
        If Dirty() Then moVote.StrategyManagerSettingsDate = Now()

        For lIndex As Integer = 0 To moStrategyTable.Rows.Count - 1
            sStrategy = moStrategyTable.Rows(lIndex).Item(1)
            sStrategyFilePath = AppPath() & "\Strategies\" & sStrategy & ".ots"
            bLoaded = moVote.StrategyLoaded(sStrategy)
            bEnabled = moStrategyTable.Rows(lIndex)(0)

            ' Newly enabled strategies are added by file path, enabled by name and then compiled;
            ' newly disabled ones are removed by path and their scripts cleaned.
            If Not bLoaded And bEnabled Then
                Dim objStrategy As CStrategyMain
                objStrategy = moVote.AddStrategy(sStrategyFilePath)
                moVote.EnableStrategy(sStrategy)
                objStrategy.CompileStrategy(sStrategy, False)
            End If

            If bLoaded And Not bEnabled Then
                moVote.RemoveStrategy(sStrategyFilePath)
                moVote.CleanStrategyScripts(sStrategy)
            End If
        Next lIndex

        moVote.EnableAnalysis(Not chkDisableAnalysis.Checked)

        ' Only mbDirty is cleared here; mbSVDirty stays set and is still reported by
        ' StrategyVotingDirty.
        mbDirty = False
    End Sub

    Private Sub SelectRow(ByVal nIndex As Integer)
        ' Clearing first keeps exactly one selected row, and setting Bookmark moves the grid's
        ' current row to that same index.
        tdbStrategies.SelectedRows.Clear()
        tdbStrategies.SelectedRows.Add(nIndex)
        tdbStrategies.Bookmark = nIndex
    End Sub

    Public Function IsStrategyEnabled(ByVal sStrategy As String) As Boolean

        ' Names that are not listed count as disabled.
        Return mColStrategies.ContainsKey(sStrategy) AndAlso mColStrategies.Item(sStrategy)

    End Function

    Public Function GetStrategies() As SortedList(Of String, Boolean)

        ' Returns the control's own list, so changes made by the caller also change what
        ' IsStrategyEnabled reports.
        Return mColStrategies

    End Function

    Public Function GetStrategyAtRow(
                                    ByVal nRow As Integer
                                    ) As String

        ' An index past the last table row gives an empty string; rows are counted in the table's
        ' load order, which is alphabetical by name.
        If nRow >= moStrategyTable.Rows.Count Then Return ""

        Return moStrategyTable.Rows.Item(nRow).Item(1)
    End Function

End Class
