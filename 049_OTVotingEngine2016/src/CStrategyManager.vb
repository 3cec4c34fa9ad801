Option Explicit On

Imports System.IO
Imports DrasaDex
Imports OTUtility2016

' The strategies of the profile (the .ots files of the Strategies folder) and the periods they
' are analysed in; runs a strategy's vote on a bar series.
<System.Runtime.InteropServices.Guid(CStrategyManagerClassId)>
Public Class CStrategyManager
    Implements IStrategyManager

    ''' <summary>
    ''' Every strategy file lookup, listing and save in the manager builds its names with this
    ''' extension.
    ''' </summary>
    Public Const STRATEGY_EXT As String = ".ots"
    ''' <summary>
    ''' Shared, so every manager instance sees the same folder; an empty value means the default
    ''' folder under AppPath.
    ''' </summary>
    Private Shared msStrategyFolder As String = ""

    ''' <summary>
    ''' Keyed by strategy name, which LoadSettings takes from the file name, compared without case.
    ''' Adding a strategy whose name is already a key replaces the earlier one rather than adding a
    ''' second.
    ''' </summary>
    Private mcolStrategies As New SortedList(Of String, CStrategyMain)(StringComparer.OrdinalIgnoreCase)
    Private mcolPeriods As New List(Of CPeriod)
    ''' <summary>
    ''' Name of the strategy reported as best. LoadStrategies moves it to a loaded strategy when it
    ''' names none.
    ''' </summary>
    Private msBestStrategy As String = ""

    ' The folder of the strategy files: AppPath\Strategies unless set.
    Public Shared Property StrategyFolder As String
        Get
            Return If(msStrategyFolder <> "", msStrategyFolder, Path.Combine(modAppUtils.AppPath(), "Strategies"))
        End Get
        Set(ByVal value As String)
            msStrategyFolder = value
        End Set
    End Property

    ' A free path in the strategy folder for a new strategy named after sStrategy ("Name 2", "Name 3" ...).
    Public Shared Function GetNewPath(ByVal sStrategy As String, ByVal sGroup As String, ByRef sPath As String, ByRef sNewStrategy As String) As Boolean
        If String.IsNullOrEmpty(sStrategy) Then Return False
        ' The folder is made first so the path returned can be written at once; an existing folder
        ' is left as it is.
        Directory.CreateDirectory(StrategyFolder)
        ' Numbering starts at 2. For example, "Trend" with "Trend 2.ots" already present yields
        ' "Trend 3". When every number up to 10000 is taken, the result is False, and sPath and
        ' sNewStrategy are left holding the last name tried.
        For n As Integer = 2 To 10000
            sNewStrategy = sStrategy & " " & n
            sPath = Path.Combine(StrategyFolder, sNewStrategy & STRATEGY_EXT)
            If Not File.Exists(sPath) Then Return True
        Next
        Return False
    End Function

    ' Loads the strategy files of the strategy folder; with a profile, those its Strategies section
    ' ticks. Returns their number.
    Public Function LoadStrategies(Optional ByVal sProfilePath As String = "", Optional ByVal nProfileMode As enuProfileMode = 0, Optional ByVal oParent As Object = Nothing, Optional ByVal bShowErrors As Boolean = False) As Integer Implements IStrategyManager.LoadStrategies
        ' The profile is consulted only when its file exists; otherwise every strategy file of the
        ' folder stays loaded.
        Dim oIni As CIni = If(sProfilePath <> "" AndAlso File.Exists(sProfilePath), New CIni(sProfilePath, "INI"), Nothing)
        ' Cleared first, so strategies whose files are gone no longer appear after a reload.
        mcolStrategies.Clear()
        If Directory.Exists(StrategyFolder) Then
            For Each sFile As String In Directory.GetFiles(StrategyFolder, "*" & STRATEGY_EXT)
                ' Each file is loaded through AddStrategy and then dropped again when the
                ' profile's Strategies section does not tick its name; a missing entry counts as
                ' unticked.
                Dim sName As String = AddStrategy(sFile).Name
                If oIni IsNot Nothing AndAlso Not CBool(oIni.LoadData("Strategies", sName, False)) Then mcolStrategies.Remove(sName)
            Next
        End If
        If oIni IsNot Nothing Then oIni.Dispose()
        ' AddStrategy may have set the best strategy to a name that was dropped on the line above,
        ' so it is checked here. For example, when "X" is not loaded, the first name in sorted
        ' order is taken, or "" when nothing is loaded.
        If Not mcolStrategies.ContainsKey(msBestStrategy) Then msBestStrategy = If(mcolStrategies.Count > 0, mcolStrategies.Keys(0), "")
        Return mcolStrategies.Count
    End Function

    ''' <summary>
    ''' Only the strategies and the best name are cleared; the periods and the settings stamp stay
    ''' as they are.
    ''' </summary>
    Public Sub Reset() Implements IStrategyManager.Reset
        mcolStrategies.Clear()
        msBestStrategy = ""
    End Sub

    ' Loads the strategy file sPath (replacing a loaded one of its name); returns it.
    Public Function AddStrategy(ByVal sPath As String) As CStrategyMain
        Dim oStrategy As New CStrategyMain
        ' The file is parsed as XML, so a file that cannot be read throws out of here, and out of
        ' the LoadStrategies loop as well.
        oStrategy.LoadSettings(sPath)
        mcolStrategies(oStrategy.Name) = oStrategy
        ' Only the first strategy added while no best name is set becomes the best one; later
        ' additions leave it alone.
        If msBestStrategy = "" Then msBestStrategy = oStrategy.Name
        Return oStrategy
    End Function

    ' Adds a strategy made in code and writes it to the strategy folder.
    Public Sub AddStrategy(ByVal oStrategy As CStrategyMain)
        Directory.CreateDirectory(StrategyFolder)
        ' The file name comes from the strategy's Name. An existing file of that name is
        ' overwritten without a .bak copy.
        oStrategy.SaveSettings(Path.Combine(StrategyFolder, oStrategy.Name & STRATEGY_EXT), False)
        mcolStrategies(oStrategy.Name) = oStrategy
    End Sub

    ' Unloads the strategy named sStrategy or loaded from the path sStrategy (its file stays).
    Public Sub RemoveStrategy(ByVal sStrategy As String)
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        ' The key is the strategy's name even when it was found by its path.
        If oStrategy IsNot Nothing Then mcolStrategies.Remove(oStrategy.Name)
    End Sub

    ' The strategy named sStrategy, or loaded from the path sStrategy; Nothing when not loaded.
    Public Function GetStrategy(ByVal sStrategy As String) As CStrategyMain
        Dim oStrategy As CStrategyMain = Nothing
        ' SortedList.TryGetValue throws on a Nothing key, so Nothing is answered here first.
        If sStrategy Is Nothing Then Return Nothing
        ' The name is tried first and then each loaded path, so a name match wins over another
        ' strategy whose path is the same text.
        If mcolStrategies.TryGetValue(sStrategy, oStrategy) Then Return oStrategy
        For Each oStrategy In mcolStrategies.Values
            If String.Equals(oStrategy.Path, sStrategy, StringComparison.OrdinalIgnoreCase) Then Return oStrategy
        Next
        Return Nothing
    End Function

    Public ReadOnly Property Strategy(ByVal sStrategy As String) As CStrategyMain
        Get
            Return GetStrategy(sStrategy)
        End Get
    End Property

    Public ReadOnly Property Strategy(ByVal nIndex As Integer) As String Implements IStrategyManager.Strategy
        Get
            ' Index into the names in their sorted, case-insensitive order; an index outside 0 to
            ' NumStrategies - 1 throws.
            Return mcolStrategies.Keys(nIndex)
        End Get
    End Property

    ' The strategy named sUniqueID, else the block of that UniqueID in a strategy's voting tree.
    Public Function GetStrategyByUniqueId(ByVal sUniqueID As String) As CStrategyBlockBase Implements IStrategyManager.GetStrategyByUniqueId
        ' A strategy name wins over a block ID. When several strategies hold a block with this ID,
        ' the first in name order wins.
        Dim oStrategy As CStrategyMain = GetStrategy(sUniqueID)
        If oStrategy IsNot Nothing Then Return oStrategy
        For Each oStrategy In mcolStrategies.Values
            Dim col As SortedList = oStrategy.GetVotingTree().GetTreeCollection()
            ' The tree collection maps each UniqueID to its tree node; the node's block is
            ' returned, not the node.
            If col.ContainsKey(sUniqueID) Then Return CType(col(sUniqueID), CVotingTree).moBlock
        Next
        Return Nothing
    End Function

    Public Function IsServerStrategy(ByVal sStrategy As String) As Boolean Implements IStrategyManager.IsServerStrategy
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        Return oStrategy IsNot Nothing AndAlso oStrategy.Server
    End Function

    Public Function IsTimeFrameEnabledForStrategy(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean Implements IStrategyManager.IsTimeFrameEnabledForStrategy
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        ' All three conditions must hold; an unknown name is never enabled, and an empty
        ' TimeFrames list enables every time frame.
        Return oStrategy IsNot Nothing AndAlso oStrategy.Enabled AndAlso oStrategy.IsTimeFrameEnabled(nPeriodicity, nCompression)
    End Function

    ' The newest change of the loaded strategies' settings.
    Public ReadOnly Property SettingsDate() As Date Implements IStrategyManager.SettingsDate
        Get
            ' Starting from the manager's own stamp makes a change to the strategy set count even
            ' when no file is newer. A strategy whose file is missing contributes Date.MinValue
            ' and so never raises the result.
            Dim d As Date = mdStrategyManagerSettingsDate
            For Each oStrategy As CStrategyMain In mcolStrategies.Values
                If oStrategy.SettingsDate > d Then d = oStrategy.SettingsDate
            Next
            Return d
        End Get
    End Property

    Public ReadOnly Property NumStrategies() As Integer Implements IStrategyManager.NumStrategies
        Get
            Return mcolStrategies.Count
        End Get
    End Property

    Public Function StrategyLoaded(ByVal sStrategy As String) As Boolean Implements IStrategyManager.StrategyLoaded
        Return GetStrategy(sStrategy) IsNot Nothing
    End Function

    Public Function GetStrategyNames(ByRef asNames() As String) As Integer Implements IStrategyManager.GetStrategyNames
        ' The names come in the same sorted order that Strategy(nIndex) indexes.
        asNames = mcolStrategies.Keys.ToArray()
        Return asNames.Length
    End Function

    Public Sub EnableStrategy(ByVal sStrategy As String, Optional ByVal bEnable As Boolean = True)
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        If oStrategy Is Nothing Then Exit Sub
        oStrategy.Enabled = bEnable
        ' The file is rewritten at once, so the next load keeps the switch; a strategy with no
        ' path changes only in memory.
        If oStrategy.Path <> "" Then oStrategy.SaveSettings(oStrategy.Path, False)
    End Sub

    Public Property BestStrategy() As String Implements IStrategyManager.BestStrategy
        Get
            Return msBestStrategy
        End Get
        Set(ByVal value As String)
            ' Any name is accepted; LoadStrategies only corrects it on its next run.
            msBestStrategy = value
        End Set
    End Property

    ' The voted signals of sStrategy on oDP; Nothing when it is not loaded or switched off.
    Public Function GetSignals(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase) As CSignalsBase Implements IStrategyManager.GetSignals
        Dim oStrategy As CStrategyMain = GetStrategy(sStrategy)
        ' A switched-off strategy gives Nothing rather than an empty signal set, so callers must
        ' check for Nothing.
        If oStrategy Is Nothing OrElse Not oStrategy.Enabled Then Return Nothing
        Return oStrategy.GetSignals(oDP, oIndicators)
    End Function

    ' The stored analysis results of a symbol: AppPath\Results (ResultsDSS for the DSS analysis)\<symbol key>.
    Public Function GetResult(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bDSS As Boolean) As CVotingResultBase Implements IStrategyManager.GetResult
        ' For example, symbol "AB/C", country "US", exchange "X" and a type value of 2 give
        ' "AB/C_US_X_2", and the next line turns it into "AB-C_US_X_2".
        Dim sKey As String = String.Join("_", sSymbol, sCountry, sExchange, CInt(nSymbolType).ToString())
        ' Every character not allowed in a file name becomes '-', so symbols that differ only in
        ' such characters share one results folder.
        For Each c As Char In Path.GetInvalidFileNameChars() : sKey = sKey.Replace(c, "-"c) : Next
        Return New CVotingResultBase(Path.Combine(modAppUtils.AppPath(), If(bDSS, "ResultsDSS", "Results"), sKey))
    End Function

    ' Drops a symbol's stored results (the core ones, or with bDSS the DSS ones; any exchange), so they are made anew.
    Public Sub DeleteSymbolOrders(ByVal sProfile As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bDSS As Boolean, ByVal bAllStrategies As Boolean) Implements IStrategyManager.DeleteSymbolOrders
        Dim sDir As String = Path.Combine(modAppUtils.AppPath(), If(bDSS, "ResultsDSS", "Results"))
        If Not Directory.Exists(sDir) Then Exit Sub
        ' The exchange is left out of the key, and the pattern below uses a wildcard in its place.
        ' For example, "ES_US_*_2" matches "ES_US_CME_2" and "ES_US_NYMEX_2" alike.
        Dim sKey As String = String.Join("_", sSymbol, sCountry)
        For Each c As Char In Path.GetInvalidFileNameChars() : sKey = sKey.Replace(c, "-"c) : Next
        For Each sFolder As String In Directory.GetDirectories(sDir, sKey & "_*_" & CInt(nSymbolType).ToString())
            ' Each matched folder is deleted with everything inside it.
            Directory.Delete(sFolder, True)
        Next
    End Sub

    ' Signals written by CVotingSignalsBase.ToBinary, read back.
    Public Function GetSignals(ByVal oReader As BinaryReader, ByVal adDates() As Date, ByVal oConditions As CConditionManager) As CVotingSignalsBase Implements IStrategyManager.GetSignals
        ' The concrete CVotingSignals does the reading, with the bar dates and conditions passed
        ' through.
        Dim oSignals As New CVotingSignals
        oSignals.ReadBinary(oReader, adDates, oConditions)
        Return oSignals
    End Function

    Public Sub AddPeriod(ByVal oPeriod As CPeriod) Implements IStrategyManager.AddPeriod
        ' Periods are kept in the order added, with no duplicate check; that order is the index
        ' used by Period(nIndex) and PCArrays.
        mcolPeriods.Add(oPeriod)
    End Sub

    Public Sub ClearPeriods() Implements IStrategyManager.ClearPeriods
        mcolPeriods.Clear()
    End Sub

    Public ReadOnly Property NumPeriods() As Integer Implements IStrategyManager.NumPeriods
        Get
            Return mcolPeriods.Count
        End Get
    End Property

    Default Public ReadOnly Property Period(ByVal nIndex As Integer) As CPeriod Implements IStrategyManager.Period
        Get
            Return mcolPeriods(nIndex)
        End Get
    End Property

    Default Public ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriod Implements IStrategyManager.Period
        Get
            ' List.Find gives Nothing when no period has this periodicity and compression.
            Return mcolPeriods.Find(Function(p) p.Periodicity = nPeriodicity AndAlso p.Compression = nCompression)
        End Get
    End Property

    ' Sets block parameters from the wizard's nested list: strategy name, block name, then the
    ' parameter's name (a system's parameter, "#n" for the n-th, or "Weight") with its value; each
    ' changed strategy is written back to its file so the next run reads the values.
    Public Sub SetParameters(ByVal colList As SortedList)
        For Each oStrategyEntry As DictionaryEntry In colList
            Dim oStrategy As CStrategyMain = GetStrategy(CStr(oStrategyEntry.Key))
            ' Entries naming a strategy that is not loaded, or whose value is not a nested
            ' SortedList, are skipped.
            If oStrategy Is Nothing OrElse Not TypeOf oStrategyEntry.Value Is SortedList Then Continue For
            For Each oNode As CVotingTree In oStrategy.GetVotingTree.GetTreeCollection.Values
                Dim oBlock As CSystemBlock = TryCast(oNode.moBlock, CSystemBlock)
                ' Blocks are matched by Name, so every system block sharing a name receives the
                ' same values.
                If oBlock Is Nothing OrElse Not CType(oStrategyEntry.Value, SortedList).ContainsKey(oBlock.Name) Then Continue For
                Dim colParams As SortedList = TryCast(CType(oStrategyEntry.Value, SortedList)(oBlock.Name), SortedList)
                If colParams Is Nothing Then Continue For
                ' CreateSystem may give Nothing; then only the "#n" names can match, and only up
                ' to the number of values the block already holds.
                Dim oSystem As CSystemBase = oBlock.CreateSystem()
                For Each oParam As DictionaryEntry In colParams
                    Dim sName As String = CStr(oParam.Key)
                    ' Continue For here moves on to the next parameter entry, so "Weight" is never
                    ' tried as a positional or system parameter name.
                    If String.Equals(sName, "Weight", StringComparison.OrdinalIgnoreCase) Then oBlock.Weight = CSng(oParam.Value) : Continue For
                    ' The range covers both the values the block holds and the system's declared
                    ' parameters. A "#n" beyond both is ignored; for example, "#5" is dropped when
                    ' the block holds 3 values and the system declares 3.
                    For i As Integer = 0 To Math.Max(oBlock.Parameters.Count, If(oSystem Is Nothing, 0, oSystem.NumParameters)) - 1
                        ' "#2" and the system's second parameter name both address slot 1, so
                        ' whichever comes later in the list wins.
                        If String.Equals(sName, "#" & (i + 1), StringComparison.OrdinalIgnoreCase) OrElse (oSystem IsNot Nothing AndAlso i < oSystem.NumParameters AndAlso String.Equals(sName, oSystem.ParameterName(i), StringComparison.OrdinalIgnoreCase)) Then
                            ' The list is padded up to slot i with the system's defaults, and with
                            ' 0 past them. For example, with 1 stored value, 3 system parameters
                            ' and "#3", ParameterValue(1) and ParameterValue(2) are appended, then
                            ' slot 2 is overwritten.
                            Do While oBlock.Parameters.Count <= i : oBlock.Parameters.Add(If(oSystem IsNot Nothing AndAlso oBlock.Parameters.Count < oSystem.NumParameters, oSystem.ParameterValue(oBlock.Parameters.Count), 0)) : Loop
                            ' CSng throws on a value that is not numeric, which stops the whole
                            ' update part-way.
                            oBlock.Parameters(i) = CSng(oParam.Value)
                        End If
                    Next
                Next
            Next
            ' Every strategy that passed the checks above is rewritten, whether or not a value
            ' actually differed.
            If oStrategy.Path <> "" Then oStrategy.SaveSettings(oStrategy.Path, False)
        Next
    End Sub

    ' Readies oStrategy for the strategy file sPath: read from it when it exists, else named after it.
    Public Sub InitStrategy(ByVal oStrategy As CStrategyMain, ByVal sPath As String)
        If File.Exists(sPath) Then
            oStrategy.LoadSettings(sPath)
        Else
            ' With no file yet, only Path and Name are set (Name also sets UniqueID); the other
            ' settings keep their current values until a save creates the file.
            oStrategy.Path = sPath
            oStrategy.Name = IO.Path.GetFileNameWithoutExtension(sPath)
        End If
    End Sub

    ' Deletes the orders a run of sStrategy left in the results database sResultsPath.
    Public Sub DeleteStrategyResults(ByVal sResultsPath As String, ByVal sStrategy As String)
        If Not File.Exists(sResultsPath) Then Exit Sub
        Using oConn As New CADOConnection(CADOConnection.FormatDSNJET(sResultsPath))
            ' Only the rows are deleted; the Orders table of the strategy stays in the database.
            If oConn.TableExists("Orders_" & sStrategy) Then oConn.ExecuteNonQuery("DELETE FROM [Orders_" & sStrategy & "]")
        End Using
    End Sub

    ' The block parameters of the loaded strategies as SetParameters takes them: strategy name, block name,
    ' then each parameter's name (the system's, or "#n" for the n-th) and "Weight" with its value.
    Public Sub GetParameterList(ByVal colList As SortedList)
        For Each oStrategy As CStrategyMain In mcolStrategies.Values
            ' Existing entries for the same strategy names are replaced; other keys already in
            ' colList are kept.
            colList(oStrategy.Name) = GetParameterList(oStrategy)
        Next
    End Sub

    Private Shared Function GetParameterList(ByVal oStrategy As CStrategyMain) As SortedList
        Dim colBlocks As New SortedList
        For Each oNode As CVotingTree In oStrategy.GetVotingTree.GetTreeCollection.Values
            Dim oBlock As CSystemBlock = TryCast(oNode.moBlock, CSystemBlock)
            If oBlock Is Nothing Then Continue For
            Dim oSystem As CSystemBase = oBlock.CreateSystem()
            Dim colParams As New SortedList
            For i As Integer = 0 To Math.Max(oBlock.Parameters.Count, If(oSystem Is Nothing, 0, oSystem.NumParameters)) - 1
                Dim sName As String = If(oSystem IsNot Nothing AndAlso i < oSystem.NumParameters, oSystem.ParameterName(i), "#" & (i + 1))
                ' ParameterValue is reached only when i is at or past the stored count. By the
                ' loop bound, oSystem then exists and i is below NumParameters. For example, with
                ' 1 stored value and 3 system parameters, slot 0 shows the stored value and slots
                ' 1 and 2 show the system's defaults.
                colParams(sName) = If(i < oBlock.Parameters.Count, oBlock.Parameters(i), oSystem.ParameterValue(i))
            Next
            ' The weight goes in the same list as the parameters, under the key SetParameters
            ' looks for first.
            colParams("Weight") = oBlock.Weight
            colBlocks(oBlock.Name) = colParams
        Next
        Return colBlocks
    End Function

    ' Lists the block parameters of the strategy file sPath; each one chosen is handed to delAddParam with its
    ' current value. True when one was chosen.
    Public Function EditSettingsEx(ByVal sProfileName As String, ByVal sPath As String, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, ByVal oParent As Object) As Boolean Implements IStrategyManager.EditSettingsEx
        Dim oStrategy As New CStrategyMain
        Dim bAdded As Boolean
        ' A fresh copy is read from sPath; it is not added to the loaded strategies, and nothing
        ' in this dialog writes it back.
        InitStrategy(oStrategy, sPath)
        Dim colBlocks As SortedList = GetParameterList(oStrategy)
        Using oForm As New Form With {.Text = "Strategy Parameters: " & oStrategy.Name, .ClientSize = New Size(360, 330), .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False}
            Dim lstParams As New ListBox With {.Left = 8, .Top = 8, .Width = 344, .Height = 280, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
            Dim cmdAdd As New Button With {.Text = "Add", .Left = 196, .Top = 298, .Width = 75, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
            Dim cmdClose As New Button With {.Text = "Close", .Left = 277, .Top = 298, .Width = 75, .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
            ' The entries are filled in the same loop as the list items, so a list index addresses
            ' its entry directly.
            Dim colEntries As New List(Of String())
            For Each oBlock As DictionaryEntry In colBlocks
                For Each oParam As DictionaryEntry In CType(oBlock.Value, SortedList)
                    colEntries.Add(New String() {oStrategy.Name, CStr(oBlock.Key), CStr(oParam.Key), CStr(oParam.Value)})
                    lstParams.Items.Add(oBlock.Key & "\" & oParam.Key & " = " & oParam.Value)
                Next
            Next
            Dim delAdd As EventHandler = Sub()
                                             If lstParams.SelectedIndex < 0 Then Exit Sub
                                             Dim asEntry() As String = colEntries(lstParams.SelectedIndex)
                                             ' The value went through CStr from a Single, so CSng
                                             ' reads it back in the same culture.
                                             Dim fValue As Single = CSng(asEntry(3))
                                             ' The parameter is handed on as its strategy, block
                                             ' and name path, with the current value as both
                                             ' values and a step of 1.
                                             delAddParam(New String() {asEntry(0), asEntry(1), asEntry(2)}, enuFieldType.enuFieldTypeSingle, False, fValue, fValue, 1)
                                             bAdded = True
                                         End Sub
            AddHandler cmdAdd.Click, delAdd
            ' A double-click adds the selected parameter just as the Add button does.
            AddHandler lstParams.DoubleClick, delAdd
            oForm.Controls.AddRange(New Control() {lstParams, cmdAdd, cmdClose})
            ' The Close button's Cancel result closes the modal form, and Esc does the same
            ' through CancelButton.
            oForm.CancelButton = cmdClose
            ' A parent that is not a window gives Nothing here, so the dialog opens with no owner.
            oForm.ShowDialog(TryCast(oParent, IWin32Window))
        End Using
        ' The result reports whether Add was used at least once, not how the dialog was closed.
        Return bAdded
    End Function

End Class
