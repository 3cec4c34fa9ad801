' Runs a Strategy Maker experiment, which searches combinations of strategy blocks. Groups of
' interchangeable blocks are loaded from an INI section inside a results file. Execute then loops:
' the optimizer picks a new combination, the walk-forward engine runs, back-test and forward-test
' statistics are measured, and one text line per finished iteration is appended to a log under the
' SMDIR folder. maoBlocks, mnIteration, mbPaused and the optimizer are shared by every stage.
' LoadExperiment must fill maoBlocks before LoadRunSettings hands them to a new optimizer, and
' SaveExperiment writes them back along with the Statistics table. Execute swaps a working copy of
' the chosen strategy into the live strategies folder for the run and restores the original in its
' Finally block. The Stopped and Paused flags are checked between steps, and a paused run resumes
' at its saved iteration instead of reinitializing.
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
Imports System.IO
Imports OTReportingEngine2016

''' <summary>
''' Indexing an instance with an integer returns one block group through the default Block property.
''' </summary>
Public Class CMakerExperiment

  ''' <summary>
  ''' Raised once per analyzed iteration, after its log line is written, with the statistics just
  ''' computed and the 1-based iteration number.
  ''' </summary>
  Public Delegate Sub ProgressEventHandler(oStatistics As OTStrategyWizard2016.CStatistics, nIteration As Long)
  Public Event Progress As ProgressEventHandler

  ''' <summary>
  ''' Raised with bInitialize True before the search loop starts, carrying the starting count (0 for
  ''' a new run, the saved count on resume), then with False after each analyzed iteration.
  ''' </summary>
  Public Delegate Sub StatusBarUpdateEventHandler(ByVal nIteration As Long, ByVal bInitialize As Boolean)
  Public Event StatusBarUpdate As StatusBarUpdateEventHandler

  ''' <summary>
  ''' Raised only when the search loop ends on its own, never after a stop or pause.
  ''' </summary>
  Public Delegate Sub StatusCompleteEventHandler()
  Public Event StatusComplete As StatusCompleteEventHandler

  ''' <summary>
  ''' Folder under the application path that holds the default results file, the base strategy
  ''' copies and the text logs.
  ''' </summary>
  Public Const SMDIR As String = "\StrategyMaker"

  ''' <summary>
  ''' Columns come either from InitializeDataTables or from the Statistics table loaded out of the
  ''' results file. SaveExperiment rebuilds the database table from whatever columns are here.
  ''' </summary>
  Public mdtStatistics As DataTable

  ''' <summary>
  ''' The results file is opened both as an INI file and as a JET database. Its file name without
  ''' extension also names the base strategy copy under SMDIR\Strategies.
  ''' </summary>
  Private msPath As String
  ''' <summary>
  ''' Replaced by LoadRunSettings with an exhaustive or a fast-search optimizer, depending on
  ''' mbExhaustive.
  ''' </summary>
  Private moOptimizer As CMakerOptimizerBase
  ''' <summary>
  ''' One CBlock per block type. Each holds the strategy/unique-ID entries that the search can put
  ''' into that slot.
  ''' </summary>
  Private maoBlocks() As CBlock
  ''' <summary>
  ''' Count of completed iterations. It is saved and loaded with the experiment so a paused run can
  ''' continue from it.
  ''' </summary>
  Private mnIteration As Integer
  Private msStrategy As String
  Private msSimulationMethod As String
  Private mbExhaustive As Boolean
  ''' <summary>
  ''' Periodicity and compression are stamped onto the equity parameters and passed to order loading
  ''' on every iteration.
  ''' </summary>
  Private mnPeriodicity As enuPeriodicity
  Private mnCompression As Short
  ''' <summary>
  ''' Relative name only: Execute and AnalyzeStrategy prefix it with the application path and SMDIR.
  ''' </summary>
  Private msCSVOutputPath As String
  Private mbAppendToFile As Boolean
  ''' <summary>
  ''' When True, Execute overwrites msCSVOutputPath with a name built from the strategy and the
  ''' results file.
  ''' </summary>
  Private mbAutoName As Boolean
  ''' <summary>
  ''' Set through the Stopped property while Execute runs; AnalyzeStrategy and the loop condition
  ''' check it between steps.
  ''' </summary>
  Private mbStopped As Boolean
  Private mbPaused As Boolean
  ''' <summary>
  ''' Product of the step counts from CalculateStrategyPermutations; Execute also uses it as the
  ''' hard cap on iterations.
  ''' </summary>
  Private mdblPermutations As Double

  ''' <summary>
  ''' Builds an empty statistics table: iteration and block text, then a back-test group, a
  ''' forward-test group and an FT/BT deviation group, then a Strategy n / Block n column pair for
  ''' each block group. maoBlocks must already be loaded, because the pair count comes from it.
  ''' </summary>
  Public Sub InitializeDataTables()

    Dim sError As String = String.Empty

    Try
      mdtStatistics = New DataTable()

      mdtStatistics.Columns.Add("Iteration", System.Type.GetType("System.Int32"))
      mdtStatistics.Columns.Add("Blocks", System.Type.GetType("System.String"))
      mdtStatistics.Columns.Add("BT NT", System.Type.GetType("System.Int32"))
      mdtStatistics.Columns.Add("BT HR", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT PPT", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT Prof %", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT APR", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT ROI", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT WDD", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT ROI / WDD", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT Avg Win", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT Avg Loss", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT Avg Win / Avg Loss", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("BT Gain StdDev", System.Type.GetType("System.Single"))
      ' Profit factor columns exist only under this authorization, so column positions after this
      ' point vary; code that reads columns by name is unaffected.
      If goSecurity.AuthorizedStrategyWizard3 Then mdtStatistics.Columns.Add("BT Profit Factor", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT NT", System.Type.GetType("System.Int32"))
      mdtStatistics.Columns.Add("FT HR", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT PPT", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT Prof %", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT APR", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT ROI", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT WDD", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT ROI / WDD", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT Avg Win", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT Avg Loss", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT Avg Win / Avg Loss", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT Gain StdDev", System.Type.GetType("System.Single"))
      If goSecurity.AuthorizedStrategyWizard3 Then mdtStatistics.Columns.Add("FT Profit Factor", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT/BT Deviation ROI/WDD", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT/BT Deviation ROI", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT/BT Deviation PPT", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT/BT Deviation HR", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT/BT Deviation Avg Win", System.Type.GetType("System.Single"))
      mdtStatistics.Columns.Add("FT/BT Deviation Avg Win/Avg Loss", System.Type.GetType("System.Single"))
      If goSecurity.AuthorizedStrategyWizard3 Then mdtStatistics.Columns.Add("FT/BT Deviation Profit Factor", System.Type.GetType("System.Single"))

      ' CreateStrategy reads these columns back by the same "Strategy n" and "Block n" names, so
      ' the two places must stay in step.
      For nBlock As Integer = 0 To maoBlocks.Length - 1
        mdtStatistics.Columns.Add("Strategy " & nBlock, System.Type.GetType("System.String"))
        mdtStatistics.Columns.Add("Block " & nBlock, System.Type.GetType("System.String"))
      Next

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      ' When the filter accepts the exception, it first gathers native exception details into
      ' sError. The error is then logged and execution continues after the Try, so a failed step
      ' leaves fields as far as they got and functions return their default value.
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try
  End Sub

  ''' <summary>
  ''' Turns one row of the statistics grid into a standalone strategy file. It takes each group's
  ''' strategy and unique ID from the row's Strategy n / Block n columns, copies the base strategy
  ''' file to a new path, and applies the blocks through the strategy manager. It returns True only
  ''' when every step finishes; a declined path, a missing base file or a logged error returns
  ''' False.
  ''' </summary>
  Public Function CreateStrategy(oStrategyMgr As CStrategyManager, oRow As DataRowView) As Boolean

    Dim sStrategyPath As String
    Dim sStrategyFileName As String
    Dim sError As String = String.Empty
    Dim sRoboStratPath As String

    Try

      If CStrategyManager.GetNewPath(msStrategy, "All Strategies", sStrategyPath, sStrategyFileName) Then

        ' The row's choices are written into the objects returned by Clone, not into maoBlocks'
        ' own items.
        Dim oBlocks(maoBlocks.Length - 1) As CBlock

        For nBlock As Integer = 0 To maoBlocks.Length - 1
          oBlocks(nBlock) = maoBlocks(nBlock).Clone
          oBlocks(nBlock).sCurrentStrategy = CStr(oRow("Strategy " & nBlock.ToString))
          oBlocks(nBlock).sCurrentUniqueID = CStr(oRow("Block " & nBlock.ToString))
        Next

        ' The base file is named after the results file. For example, results "Run1.otd" gives
        ' "<app>\StrategyMaker\Strategies\Run1.ots".
        sRoboStratPath = AppPath() & SMDIR & "\Strategies\" & System.IO.Path.GetFileNameWithoutExtension(msPath) & ".ots"

        ' Dir with the Directory attribute returns an empty string when the folder is missing.
        ' Either a missing folder or a missing base file aborts before anything is copied.
        If Len(Dir(AppPath() & SMDIR & "\Strategies\", FileAttribute.Directory)) = 0 OrElse Not FileExists(sRoboStratPath) Then
          MsgBox("Cannot create strategy.  The base strategy does not exist.", MsgBoxStyle.Exclamation, "Strategy Maker")
          Exit Function
        End If

        FileCopy(sRoboStratPath, sStrategyPath)

        ' The new file must be loaded in the manager before ApplyBlocks can reach it by file name.
        ' It is removed again afterwards, so the file stays on disk but is not left loaded.
        oStrategyMgr.AddStrategy(sStrategyPath)

        CMakerOptimizerBase.ApplyBlocks(sStrategyFileName, oBlocks, oStrategyMgr, True)

        oStrategyMgr.RemoveStrategy(sStrategyPath)
        CreateStrategy = True
      End If

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

  End Function

  ''' <summary>
  ''' Multiplies the step counts of all groups. Groups with 2, 3 and 4 steps give 24. No groups
  ''' gives 1, and any product below 2 becomes 0. With 0, Execute's count check ends the loop after
  ''' its first analyzed iteration. A Double is used so large products do not overflow.
  ''' </summary>
  Friend Function CalculateStrategyPermutations() As Double

    mdblPermutations = 1

    If Not maoBlocks Is Nothing Then
      For nIndex As Integer = 0 To maoBlocks.Length - 1
        mdblPermutations *= maoBlocks(nIndex).NumSteps()
      Next
    End If

    If mdblPermutations < 2 Then
      mdblPermutations = 0
    End If

    Return mdblPermutations

  End Function

  ''' <summary>
  ''' Loads a saved experiment. The results path comes from the global INI; both a missing key and
  ''' an empty value fall back to StrategyMaker.otd under SMDIR. The block groups, paused flag and
  ''' iteration count are read from that file's INI section, then the run settings are loaded, and
  ''' finally the Statistics table is read from the same file as a JET database.
  ''' </summary>
  Public Sub LoadExperiment()

    Dim oIni As CIni
    Dim oConnection As CADOConnection
    Dim sSQL As String
    Dim sError As String = String.Empty

    Try
      msPath = goGlobals.goIni.LoadData("Strategy Maker", "ResultsPath", AppPath() & SMDIR & "\StrategyMaker.otd")

      If msPath.Length = 0 Then
        msPath = AppPath() & SMDIR & "\StrategyMaker.otd"
      End If

      oIni = New CIni(msPath, "Ini")

      CheckSettingsVersion(oIni)

      ' A NumBlock of 0 gives ReDim with upper bound -1, which is an empty array, so the load loop
      ' does nothing.
      ReDim maoBlocks(oIni.LoadData("Strategy Maker", "NumBlock", 0) - 1)
      For nIndex As Integer = 0 To maoBlocks.Length - 1
        maoBlocks(nIndex) = New CBlock()
        maoBlocks(nIndex).Load(oIni, "Strategy Maker", "Block " & nIndex)
      Next

      mbPaused = oIni.LoadData("Strategy Maker", "Paused", False)
      ' The current in-memory count is the default, so a missing key leaves mnIteration unchanged.
      mnIteration = oIni.LoadData("Strategy Maker", "Iteration", mnIteration)

      oIni.Dispose()

      ' Must follow the block load, because the new optimizer's LoadSettings receives maoBlocks
      ' and mnIteration.
      LoadRunSettings()

      oConnection = New CADOConnection(CADOConnection.FormatDSNJET(msPath))
      oConnection.Open()

      ' Rows are ordered by Iteration. A file without the table gets an empty one shaped from the
      ' blocks just loaded.
      If oConnection.TableExists("Statistics") Then
        sSQL = "SELECT * FROM [Statistics] ORDER BY [Iteration] ASC"
        mdtStatistics = oConnection.GetDataTable(sSQL, "Statistics")
      Else
        InitializeDataTables()
      End If

      oConnection.Close()
      oConnection.Dispose()

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      ' On failure the connection, if one was created, is disposed before returning.
      If Not oConnection Is Nothing Then oConnection.Dispose()
    End Try

  End Sub

  ''' <summary>
  ''' Rereads the results path and output options. It then builds a fresh optimizer, replacing any
  ''' earlier one, and passes it the current blocks and iteration count. Defaults: exhaustive on,
  ''' append on, automatic naming off, and an empty simulation method.
  ''' </summary>
  Public Sub LoadRunSettings()

    Dim oIni As CIni
    Dim sError As String = String.Empty

    Try
      msPath = goGlobals.goIni.LoadData("Strategy Maker", "ResultsPath", AppPath() & SMDIR & "\StrategyMaker.otd")

      If msPath.Length = 0 Then
        msPath = AppPath() & SMDIR & "\StrategyMaker.otd"
      End If

      oIni = New CIni(msPath, "Ini")

      CheckSettingsVersion(oIni)

      msCSVOutputPath = oIni.LoadData("Strategy Maker", "OutputFile", "StrategyMaker.txt")
      mbAutoName = oIni.LoadData("Strategy Maker", "AutomaticFile", False)
      mbAppendToFile = oIni.LoadData("Strategy Maker", "AppendToFile", True)
      ' An empty method makes CalculateStatistics compute statistics from orders. A non-empty one
      ' names a portfolio simulation method, which GetSimulationStats matches without regard to
      ' case.
      msSimulationMethod = oIni.LoadData("Strategy Maker", "PortfolioSimulationMethod", "")
      mbExhaustive = oIni.LoadData("Strategy Maker", "Exhaustive", True)
      If mbExhaustive Then
        moOptimizer = New CMakerOptimizerExhaustive()
      Else
        ' The fast-search optimizer receives the INI both in its constructor and in LoadSettings.
        moOptimizer = New CMakerOptimizerFastSearch(oIni)
      End If
      moOptimizer.LoadSettings(oIni, maoBlocks, mnIteration)
      oIni.Dispose()

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

  End Sub

  ''' <summary>
  ''' Saves to the current msPath; see the two-argument overload for what bReSave changes.
  ''' </summary>
  Public Sub SaveExperiment(bReSave As Boolean)

    Dim sError As String = String.Empty

    Try

      SaveExperiment(bReSave, msPath)

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try
  End Sub

  ''' <summary>
  ''' Always writes the block groups, paused flag and iteration count, and records sPath as the
  ''' global results path so later loads read this file. With bReSave it also writes the run
  ''' settings and optimizer settings, and drops and recreates the Statistics table from
  ''' mdtStatistics. Without it, only pending row changes are pushed to the existing table, as
  ''' Execute does when resuming.
  ''' </summary>
  Public Sub SaveExperiment(bReSave As Boolean, sPath As String)

    Dim oIni As CIni
    Dim oConnection As CADOConnection
    Dim sSQL As String
    Dim sError As String = String.Empty

    Try

      oIni = New CIni(sPath, "Ini")
      goGlobals.goIni.SaveData("Strategy Maker", "ResultsPath", sPath)
      oIni.SaveData("Strategy Maker", "NumBlock", maoBlocks.Length)
      For nIndex As Integer = 0 To maoBlocks.Length - 1
        maoBlocks(nIndex).Save(oIni, "Strategy Maker", "Block " & nIndex)
      Next

      oIni.SaveData("Strategy Maker", "Paused", mbPaused)
      oIni.SaveData("Strategy Maker", "Iteration", mnIteration)
      ' The same default that LoadRunSettings uses, so a later load reads back a real name.
      If msCSVOutputPath Is Nothing Then msCSVOutputPath = "StrategyMaker.txt"

      If bReSave Then
        oIni.SaveData("Strategy Maker", "OutputFile", msCSVOutputPath)
        oIni.SaveData("Strategy Maker", "AppendToFile", mbAppendToFile)
        oIni.SaveData("Strategy Maker", "AutomaticFile", mbAutoName)
        If msSimulationMethod Is Nothing Then msSimulationMethod = ""
        oIni.SaveData("Strategy Maker", "PortfolioSimulationMethod", msSimulationMethod)
        oIni.SaveData("Strategy Maker", "Exhaustive", mbExhaustive)
        moOptimizer.SaveSettings(oIni, maoBlocks, mnIteration)
      End If

      oIni.Dispose()

      ' With no statistics table, only the INI part is saved and the database is left untouched.
      If mdtStatistics Is Nothing Then Exit Sub

      oConnection = New CADOConnection(CADOConnection.FormatDSNJET(sPath))
      oConnection.Open()

      If bReSave Then

        If oConnection.TableExists("Statistics") Then
          oConnection.ExecuteNonQuery("DROP TABLE [Statistics]")
        End If

        ' Column names are bracketed because many contain spaces and slashes, such as "BT ROI /
        ' WDD". String maps to TEXT(255), Single to SINGLE, and Short and Integer to INT, covering
        ' the types InitializeDataTables uses.
        sSQL = "CREATE TABLE [Statistics] ("
        For nIndex As Integer = 0 To mdtStatistics.Columns.Count - 1
          If mdtStatistics.Columns(nIndex).DataType Is GetType(String) Then
            sSQL &= "[" & mdtStatistics.Columns(nIndex).ColumnName & "] TEXT(255)"
          ElseIf mdtStatistics.Columns(nIndex).DataType Is GetType(Single) Then
            sSQL &= "[" & mdtStatistics.Columns(nIndex).ColumnName & "] SINGLE"
          ElseIf mdtStatistics.Columns(nIndex).DataType Is GetType(Short) Then
            sSQL &= "[" & mdtStatistics.Columns(nIndex).ColumnName & "] INT"
          ElseIf mdtStatistics.Columns(nIndex).DataType Is GetType(Integer) Then
            sSQL &= "[" & mdtStatistics.Columns(nIndex).ColumnName & "] INT"
          End If
          ' A separator goes between columns but not after the last. Two columns give "CREATE
          ' TABLE [Statistics] ([Iteration] INT, [Blocks] TEXT(255))".
          If nIndex < mdtStatistics.Columns.Count - 1 Then
            sSQL &= ", "
          End If
        Next

        sSQL &= ")"

        oConnection.ExecuteNonQuery(sSQL)
        ' The table was just created empty, so the rows are passed through CopyAdd before Update
        ' writes them.
        oConnection.Update(CADOConnection.CopyAdd(mdtStatistics), "SELECT * FROM [Statistics]")
      Else
        oConnection.Update(mdtStatistics, "SELECT * FROM [Statistics]")
      End If

      oConnection.Close()
      oConnection.Dispose()

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      If Not oConnection Is Nothing Then oConnection.Dispose()
    End Try

  End Sub

  ''' <summary>
  ''' The path is trimmed; a blank path is ignored. A non-blank path is stored in the global INI at
  ''' once, so the next LoadExperiment or LoadRunSettings opens it.
  ''' </summary>
  Public Sub SetPath(sPath As String)

    Dim sError As String = String.Empty

    Try
      sPath = sPath.Trim()

      If sPath.Length > 0 Then
        msPath = sPath
        goGlobals.goIni.SaveData("Strategy Maker", "ResultsPath", msPath)
      End If

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

  End Sub

  Public ReadOnly Property Path As String
    Get

      Dim sError As String = String.Empty

      Try
        Return msPath
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try

    End Get
  End Property

  ''' <summary>
  ''' Runs the search. It checks the inputs, reads the profile mode and equity parameters, and swaps
  ''' the base strategy into the live strategy file, keeping the original as an SM_ copy. It then
  ''' loops AnalyzeStrategy and SelectNewBlocks until one of four things happens: a stop, a pause,
  ''' the optimizer reporting no further combination, or the iteration count reaching
  ''' mdblPermutations. Both early exits happen before any file is swapped, so they need no restore.
  ''' </summary>
  Friend Sub Execute(oStrategyMgr As CStrategyManager,
                     oOT As IOTWalkForward,
                     oOTSW As IOTSignalWatch,
                     sProfileName As String,
                     tSettings As TypeAnalyzeSettings,
                     nOrderType As enuTradeTypes)

    Dim oIni As CIni = New CIni(oOT.ProfileDBPath, "INI")
    Dim oEquity As OTReportingEngine2016.CEquity = New OTReportingEngine2016.CEquity(goDBResults)
    Dim sResultsPath As String = AppPath() & "\RESULTS\" & sProfileName & ".otr"
    Dim oEquityParameters As CEquityParameters
    Dim dtTemp As DataTable
    Dim bStocks As Boolean
    Dim sStrategyPath As String
    Dim sBaseStrategyPath As String
    Dim sSavedPath As String
    Dim asStrats() As String
    Dim asUniqueIDs() As String

    If maoBlocks Is Nothing OrElse maoBlocks.Length <= 0 Then
      MsgBox("No blocks were added for Strategy Maker to search", vbExclamation, "Strategy Maker")
      oIni.Dispose()
      Exit Sub
    End If

    ' A missing Mode defaults to "Stocks", and the comparison ignores case.
    If StrComp(oIni.LoadData("Profile Description", "Mode:", "Stocks"), "Stocks", vbTextCompare) = 0 Then
      bStocks = True
    End If

    '------ Get run avg_daily_sessions, etc and grab the statistics that OT already calculated
    oEquityParameters = oEquity.LoadEquityParameters(oIni, "EquityParameters", dtTemp)
    ' This one parameters object is reused on every iteration; CalculateStatistics stamps the
    ' strategy, periodicity and compression onto it each time.
    oEquityParameters.sProfile = sProfileName
    oIni.Dispose()

    If Not oStrategyMgr.StrategyLoaded(msStrategy) Then
      MsgBox("Strategy '" & msStrategy & "' is not enabled in this profile!", vbExclamation, "Invalid strategy")
      Exit Sub
    End If

    ' Passed down so AnalyzeStrategy can delete this strategy's results after each iteration.
    Dim sCurrentStrategy As String = msStrategy
    ' This is the path for the strategy that is being changed...
    Dim sStrategiesPath As String = AppPath() & "\Strategies\"
    ' ... and this is the path of the modified strategy.
    sBaseStrategyPath = AppPath() & SMDIR & "\Strategies\" & System.IO.Path.GetFileNameWithoutExtension(msPath) & ".ots"

    ' With msStrategy "Trend", the backup is "<app>\Strategies\SM_Trend.ots" and the live file is
    ' "<app>\Strategies\Trend.ots". The base copy comes from SMDIR\Strategies.
    sSavedPath = sStrategiesPath & "SM_" & msStrategy & ".ots"
    sStrategyPath = sStrategiesPath & msStrategy & ".ots"

    ' Copy unmodified strategy to temp file and remove it from the engine.
    FileCopy(sStrategyPath, sSavedPath)
    ' The original is removed from the manager before its file is overwritten, and the modified
    ' file is then added and enabled under the same path.
    oStrategyMgr.RemoveStrategy(sStrategyPath)

    ' Copy modified strategy to main strategy file and add it to the engine.
    FileCopy(sBaseStrategyPath, sStrategyPath)
    oStrategyMgr.AddStrategy(sStrategyPath)

    ' Re-enable strategy
    oStrategyMgr.EnableStrategy(sStrategyPath)

    ' Single-element arrays, reused for every group in the reset after the loop.
    ReDim asStrats(0)
    ReDim asUniqueIDs(0)

    goProcess.PauseQueue(False)

    ' For example, strategy "Trend" with results "Run1.otd" gives "TrendRun1.txt" inside SMDIR.
    If mbAutoName Then
      ' Change the ID each iteration:
      msCSVOutputPath = msStrategy & System.IO.Path.GetFileNameWithoutExtension(msPath) & ".txt"
    End If

    ' The header is written once per run, before any iteration; the log is first truncated when
    ' appending is off. A non-empty simulation method switches the return column label from APR to
    ' ROI.
    LogStatisticsHeader(AppPath() & SMDIR & "\" & msCSVOutputPath, mbAppendToFile, msStrategy, msSimulationMethod.Length > 0, maoBlocks)

    ' Cleared so a stop left over from an earlier run does not end this one at once.
    mbStopped = False
    Try
      ' On resume, only the INI part and pending rows are saved, so the file no longer reads as
      ' paused. The optimizer state and iteration count carry over.
      If mbPaused Then
        'If continuing from a pause then do not initialize.
        mbPaused = False
        SaveExperiment(False)
      Else
        'If starting a new problem or just starting stand alone vote tool then initialize.
        moOptimizer.Initialize(msStrategy, maoBlocks, oStrategyMgr)
        mnIteration = 0
      End If

      ' The status bar starts from mnIteration, so a resumed run shows the saved count.
      RaiseEvent StatusBarUpdate(mnIteration, True)

      ' The Loop Until condition short-circuits left to right. SelectNewBlocks is not called after
      ' a stop or pause; otherwise it runs once per finished iteration, and a False from it ends
      ' the run. With 24 permutations, the count check ends the loop after the 24th iteration even
      ' if the optimizer still returns True.
      Do

        ' The iteration number passed is one ahead of the count, so the first analyzed iteration
        ' is numbered 1. A False result (stop or pause during the run, or failed statistics)
        ' leaves the count unchanged.
        If AnalyzeStrategy(oStrategyMgr, oOT, oOTSW, maoBlocks, sProfileName, sResultsPath, bStocks, sCurrentStrategy, tSettings, nOrderType, oEquityParameters, mnIteration + 1) Then
          mnIteration += 1
        Else
          Exit Do
        End If

      Loop Until (mbStopped) OrElse (mbPaused) OrElse (Not moOptimizer.SelectNewBlocks(msStrategy, maoBlocks, oStrategyMgr, mnIteration, mdblPermutations)) OrElse (mnIteration >= mdblPermutations)

      ' After the loop, each group's first strategy and unique ID (index 0) is handed to
      ' SetBlocks.
      For Each oBlock As CBlock In maoBlocks
        asUniqueIDs(0) = oBlock.asUniqueID(0)
        asStrats(0) = oBlock.asStrategy(0)
        oStrategyMgr.SetBlocks(oBlock.asStrategy(0), asUniqueIDs, asStrats, asUniqueIDs, 0, False)
      Next

      ' A stop or pause ends the run silently; only a natural finish raises StatusComplete and
      ' shows the message.
      If (Not (mbStopped)) AndAlso (Not (mbPaused)) Then
        RaiseEvent StatusComplete()
        MsgBox("Strategy Maker is done.", MsgBoxStyle.Information, "Run Complete")
      End If

    Finally
      ' The SM_ copy is put back over the strategy and reloaded, then deleted, whether the loop ends
      ' normally or through an exception.
      FileCopy(sSavedPath, sStrategyPath)
      oStrategyMgr.AddStrategy(sStrategyPath)
      File.Delete(sSavedPath)
    End Try

  End Sub

  ''' <summary>
  ''' Adds a strategy/unique-ID entry to every group whose sType matches exactly; the comparison is
  ''' case-sensitive. If a matching group already holds the entry, the method returns without
  ''' changes. If no group has this type, a new group is appended holding the base entry first and
  ''' then the new one.
  ''' </summary>
  Public Sub AddBlock(sBaseStrategy As String, sBaseUniqueID As String, sStrategy As String, sUniqueID As String, sType As String)

    Dim sError As String = String.Empty

    Try
      ' Despite its name, bAdded stays True only when no group of this type exists, and then it
      ' means a new group must be made.
      Dim bAdded As Boolean = True

      For nBlock As Integer = 0 To maoBlocks.Length - 1
        If String.Compare(sType, maoBlocks(nBlock).sType) = 0 Then
          If maoBlocks(nBlock).Contains(sStrategy, sUniqueID) Then
            ' Already in list and do not duplicate.
            Exit Sub
          End If

          ' Add block to current block set.
          maoBlocks(nBlock).AddBlock(sStrategy, sUniqueID, sType)
          bAdded = False
        End If
      Next

      If bAdded Then
        ' Couldn't find block type so create new set of blocks
        ReDim Preserve maoBlocks(maoBlocks.Length)
        maoBlocks(maoBlocks.Length - 1) = New CBlock()
        maoBlocks(maoBlocks.Length - 1).AddBlock(sBaseStrategy, sBaseUniqueID, sType)
        maoBlocks(maoBlocks.Length - 1).AddBlock(sStrategy, sUniqueID, sType)
      End If

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

  End Sub

  ''' <summary>
  ''' Acts only on the first group whose type matches exactly. A group with two or fewer entries is
  ''' deleted whole, whether or not the given entry is in it. A larger group loses just the entry
  ''' whose strategy and unique ID both match, compared case-sensitively.
  ''' </summary>
  Public Sub RemoveBlock(sStrategy As String, sUniqueID As String, sType As String)

    Dim sError As String = String.Empty

    Try
      For nIndex As Integer = 0 To maoBlocks.Length - 1
        Dim oBlock As CBlock = maoBlocks(nIndex)
        If String.Compare(sType, oBlock.sType) = 0 Then
          If oBlock.nNumBlocks <= 2 Then
            Delete(nIndex)
            Exit Sub
          Else
            For cnt As Integer = 0 To oBlock.nNumBlocks - 1
              If String.Compare(sStrategy, oBlock.asStrategy(cnt)) = 0 AndAlso String.Compare(sUniqueID, oBlock.asUniqueID(cnt)) = 0 Then
                oBlock.RemoveBlock(cnt)
                Exit Sub
              End If
            Next
          End If
        End If
        oBlock = Nothing
      Next

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

  End Sub

  ''' <summary>
  ''' Shifts the later groups left by one, then shrinks the array. Deleting index 1 of 4 moves items
  ''' 2 and 3 down to 1 and 2 and leaves three groups; deleting the only group leaves an empty
  ''' array.
  ''' </summary>
  Public Sub Delete(nIndex As Integer)

    Dim sError As String = String.Empty

    Try

      For nBlock As Integer = nIndex + 1 To maoBlocks.Length - 1
        maoBlocks(nBlock - 1) = maoBlocks(nBlock)
      Next
      ReDim Preserve maoBlocks(maoBlocks.Length - 2)

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try
  End Sub

  ''' <summary>
  ''' The setter replaces a group directly with no duplicate or type checks; only the getter goes
  ''' through the error filter.
  ''' </summary>
  Default Public Property Block(nIndex As Integer) As CBlock
    Get
      Dim sError As String = String.Empty

      Try
        Return maoBlocks(nIndex)
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get

    Set(value As CBlock)
      maoBlocks(nIndex) = value
    End Set
  End Property

  ReadOnly Property Count As Integer
    Get

      Dim sError As String = String.Empty

      Try
        Return maoBlocks.Length
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try

    End Get
  End Property

  Public Property Strategy As String
    Get
      Dim sError As String = String.Empty

      Try
        Return msStrategy
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As String)
      msStrategy = value
    End Set
  End Property

  Public Property SimulationMethod As String
    Get
      Dim sError As String = String.Empty

      Try
        Return msSimulationMethod
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As String)
      msSimulationMethod = value
    End Set
  End Property

  ''' <summary>
  ''' Setting this while Execute runs ends the loop at its next check. The next Execute then resumes
  ''' without calling the optimizer's Initialize.
  ''' </summary>
  Public Property Paused As Boolean
    Get
      Dim sError As String = String.Empty

      Try
        Return mbPaused
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As Boolean)
      mbPaused = value
    End Set
  End Property

  ''' <summary>
  ''' Checked after RunToDo, between the two simulation passes, and in the loop condition, so a stop
  ''' takes effect at the next of these points.
  ''' </summary>
  Public Property Stopped As Boolean
    Get
      Dim sError As String = String.Empty

      Try
        Return mbStopped
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As Boolean)
      mbStopped = value
    End Set
  End Property

  ''' <summary>
  ''' Execute reaches whatever optimizer is stored here through Initialize, SelectNewBlocks and
  ''' SetFitness, so replacing it changes the search.
  ''' </summary>
  Public Property Optimizer As CMakerOptimizerBase
    Get
      Dim sError As String = String.Empty

      Try
        Return moOptimizer
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try

    End Get
    Set(value As CMakerOptimizerBase)
      moOptimizer = value
    End Set
  End Property

  ''' <summary>
  ''' Relative to the SMDIR folder. Execute overwrites it when automatic naming is on.
  ''' </summary>
  Public Property CSVOutputPath As String
    Get
      Dim sError As String = String.Empty

      Try
        Return msCSVOutputPath
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As String)
      msCSVOutputPath = value
    End Set
  End Property

  Public Property AppendToFile As Boolean
    Get
      Dim sError As String = String.Empty

      Try
        Return mbAppendToFile
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As Boolean)
      mbAppendToFile = value
    End Set
  End Property

  Public Property Periodicity As enuPeriodicity
    Get
      Dim sError As String = String.Empty

      Try
        Return mnPeriodicity
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As enuPeriodicity)
      mnPeriodicity = value
    End Set
  End Property

  Public Property Compression As Short
    Get
      Dim sError As String = String.Empty

      Try
        Return mnCompression
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As Short)
      mnCompression = value
    End Set
  End Property

  ''' <summary>
  ''' Setting this bypasses CalculateStrategyPermutations, but the value still caps Execute's
  ''' iteration count.
  ''' </summary>
  Public Property Permutations As Double
    Get
      Dim sError As String = String.Empty

      Try
        Return mdblPermutations
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                      "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
      End Try
    End Get
    Set(value As Double)
      mdblPermutations = value
    End Set
  End Property
#Region "Private Functions"
  ''' <summary>
  ''' Runs one iteration. It removes every loaded strategy except msStrategy, runs the to-do list,
  ''' and computes and logs statistics. It then raises the progress events, deletes this strategy's
  ''' stored results, and forces a garbage collection. It returns False without logging when a stop
  ''' or pause arrives during the run or the statistics fail.
  ''' </summary>
  Private Function AnalyzeStrategy(oStrategyMgr As CStrategyManager,
                                   oOT As IOTWalkForward,
                                   oOTSW As IOTSignalWatch,
                                   aoBlocks() As CBlock,
                                   sProfileName As String,
                                   sResultsPath As String,
                                   bStocks As Boolean,
                                   sStrategy As String,
                                   tSettings As TypeAnalyzeSettings,
                                   nOrderType As enuTradeTypes,
                                   oEquityParameters As CEquityParameters,
                                   nIteration As Integer) As Boolean

    Dim asStrategyNames() As String
    Dim oStatistics As CStatistics
    Dim sStrategyPath As String

    goVote.GetStrategyNames(asStrategyNames)
    For nIndex As Integer = 0 To asStrategyNames.Length - 1
      ' The name comparison is case-sensitive, and the removal is repeated on every iteration.
      If String.Compare(asStrategyNames(nIndex), msStrategy) <> 0 Then
        sStrategyPath = AppPath() & "\Strategies\" & asStrategyNames(nIndex) & ".ots"
        oStrategyMgr.RemoveStrategy(sStrategyPath)
      End If
    Next

    ' --------- Run symbols in the List
    oOT.RunToDo(False, False, False, False, False, False, True, True, True, False, False, False, True)
    ' A stop or pause requested while RunToDo was running discards this iteration before any
    ' statistics are read.
    If mbStopped Or mbPaused Then
      Return False
    End If

    '------ Calculate the Statistics
    If Not CalculateStatistics(oOT, oOTSW, sProfileName, bStocks, mnPeriodicity, mnCompression, tSettings, nOrderType, oEquityParameters, aoBlocks, nIteration, oStatistics) Then
      Return False
    End If

    ' The log line is written before Progress is raised, so listeners see statistics that are
    ' already on disk.
    LogStatistics(AppPath() & SMDIR & "\" & msCSVOutputPath, aoBlocks, oStatistics, msSimulationMethod.Length > 0, nIteration)

    RaiseEvent Progress(oStatistics, nIteration)

    RaiseEvent StatusBarUpdate(nIteration, False)

    ' Results stored under sStrategy are deleted only after they have been read and logged.
    oStrategyMgr.DeleteStrategyResults(sResultsPath, sStrategy)

    ' Waiting for finalizers lets GetTotalMemory report memory after cleanup. Dividing by
    ' 1,000,000 turns 52,345,678 bytes into "52.3MB".
    GC.Collect()
    GC.WaitForPendingFinalizers()

    Log(".NET allocated memory: " & (GC.GetTotalMemory(False) / 1000000).ToString("0.0") & "MB")

    Return True

  End Function

  ''' <summary>
  ''' Fills a new CStatistics from one of two sources. With a named simulation method, it runs the
  ''' portfolio simulation twice, back-test first and then forward-test; otherwise it reads both
  ''' periods from the stored orders. Deviation statistics are then added and the optimizer is given
  ''' the result. SetFitness is reached only on success, so a failed iteration is never scored.
  ''' </summary>
  Private Function CalculateStatistics(oOT As IOTWalkForward,
                                       oOTSW As IOTSignalWatch,
                                       sProfileName As String,
                                       bStocks As Boolean,
                                       nPeriodicity As enuPeriodicity,
                                       nCompression As Short,
                                       tSettings As TypeAnalyzeSettings,
                                       nOrderType As enuTradeTypes,
                                       oEquityParameters As CEquityParameters,
                                       aoBlock() As CBlock,
                                       nIteration As Integer,
                                       ByRef oStatistics As CStatistics) As Boolean

    Dim bSuccess As Boolean

    oStatistics = New CStatistics()

    With oStatistics
      .mtSettings = tSettings
      '------ Update Equity Parameters
      oEquityParameters.sStrategy = msStrategy
      oEquityParameters.nPeriodicity = mnPeriodicity
      oEquityParameters.nCompression = mnCompression
      .moEquityParameters = oEquityParameters

      If msSimulationMethod.Length > 0 Then

        bSuccess = GetSimulationStats(oStatistics, True, oOT, oOTSW, msSimulationMethod)
        ' A stop or pause after the back-test pass skips the forward-test pass and fails the
        ' iteration.
        If mbStopped Or mbPaused Then
          Return False
        End If

        ' Plain And evaluates both operands, so the forward-test pass runs even when the back-test
        ' pass failed. The message then covers either failure.
        bSuccess = bSuccess And GetSimulationStats(oStatistics, False, oOT, oOTSW, msSimulationMethod)

        If Not bSuccess Then
          MsgBox(TL("Selected Portfolio Simulation method is not enabled! Please enable the method you want to run."), MsgBoxStyle.Exclamation, "Invalid portfolio simulation")
          Return False
        End If
      Else

        ' One orders object serves both periods; the bBackTest flag passed to GetPerformanceStats
        ' picks which trades are measured.
        Dim oOrders As OTReportingEngine2016.COrders = New OTReportingEngine2016.COrders(goDBResults)

        oOrders.Initialize(msStrategy, tSettings, String.Empty)
        oOrders.LoadOrders(nPeriodicity, nCompression)
        .moBTEquityStatistics = GetPerformanceStats(oOrders, True)
        .moFTEquityStatistics = GetPerformanceStats(oOrders, False)

        oOrders.Dispose()

        bSuccess = True

      End If

    End With

    CalculateCustomStats(oStatistics)

    moOptimizer.SetFitness(aoBlock, nIteration, oStatistics)

    Return bSuccess

  End Function

  ''' <summary>
  ''' Computes each deviation as (FT - BT) / |BT| and leaves it at its default when the BT value is
  ''' 0. For example, BT ROI 0.20 and FT ROI 0.15 give -0.25, logged as -25.0%. Using the absolute
  ''' value keeps a negative result meaning "FT worse" even for a negative baseline: BT -0.10 and FT
  ''' -0.20 give -1.0.
  ''' </summary>
  Private Sub CalculateCustomStats(oStatistics As CStatistics)

    Dim oCurrentStats As CStatistics
    Dim oBackTestStats As CEquityStatistics
    Dim oForwardTestStats As CEquityStatistics

    oCurrentStats = oStatistics

    With oCurrentStats
      oBackTestStats = .moBTEquityStatistics
      oForwardTestStats = .moFTEquityStatistics

      ' ROI / WDD Deviation
      If oBackTestStats.fReturnDrawDownRatio <> 0 Then
        oStatistics.mfDeviationROIWDD = (oForwardTestStats.fReturnDrawDownRatio - oBackTestStats.fReturnDrawDownRatio) / Math.Abs(oBackTestStats.fReturnDrawDownRatio)
      End If

      ' ROI Deviation
      If oBackTestStats.fROI <> 0 Then
        oStatistics.mfDeviationROI = (oForwardTestStats.fROI - oBackTestStats.fROI) / Math.Abs(oBackTestStats.fROI)
      End If

      ' PPT Deviation
      If oBackTestStats.fAvgGainPercent <> 0 Then
        oStatistics.mfDeviationPPT = (oForwardTestStats.fAvgGainPercent - oBackTestStats.fAvgGainPercent) / Math.Abs(oBackTestStats.fAvgGainPercent)
      End If

      ' HR Deviation
      If oBackTestStats.dblHR <> 0 Then
        oStatistics.mfDeviationHR = (oForwardTestStats.dblHR - oBackTestStats.dblHR) / Math.Abs(oBackTestStats.dblHR)
      End If

      ' Avg Win Deviation
      If oBackTestStats.dblAvgWinDollar <> 0 Then
        oStatistics.mfDeviationAvgWin = (oForwardTestStats.dblAvgWinDollar - oBackTestStats.dblAvgWinDollar) / Math.Abs(oBackTestStats.dblAvgWinDollar)
      End If

      ' Avg Win/Avg Loss Deviation
      If oForwardTestStats.dblAveLossDollar <> 0 AndAlso
      oBackTestStats.dblAveLossDollar <> 0 AndAlso
      oBackTestStats.dblAvgWinDollar <> 0 Then
        ' Needs both average losses nonzero to form the two win/loss ratios, and the BT average
        ' win nonzero because the BT ratio is the divisor.
        oStatistics.mfDeviationAvgWinAvgLoss = ((oForwardTestStats.dblAvgWinDollar / oForwardTestStats.dblAveLossDollar) - (oBackTestStats.dblAvgWinDollar / oBackTestStats.dblAveLossDollar)) /
                                               Math.Abs((oBackTestStats.dblAvgWinDollar / oBackTestStats.dblAveLossDollar))
      End If

      ' The simulation path supplies profit factors directly. The order path computes |HR × AvgWin
      ' / ((1 - HR) × AvgLoss)| and writes it back into both statistics objects. For example, HR
      ' 0.6, win 200 and loss -100 give |120 / -40| = 3.0. That value is never negative, so its
      ' deviation divides by it without Abs.
      If msSimulationMethod.Length > 0 Then

        'Profit Factor
        If oBackTestStats.fProfitFactor <> 0 Then
          oStatistics.mfDeviationProfitFactor = (oForwardTestStats.fProfitFactor - oBackTestStats.fProfitFactor) / Math.Abs(oBackTestStats.fProfitFactor)
        End If
      Else
        oBackTestStats.fProfitFactor = Math.Abs((oBackTestStats.dblHR * oBackTestStats.dblAvgWinDollar) /
                                ((1 - oBackTestStats.dblHR) * oBackTestStats.dblAveLossDollar))
        oForwardTestStats.fProfitFactor = Math.Abs((oForwardTestStats.dblHR * oForwardTestStats.dblAvgWinDollar) /
                                ((1 - oForwardTestStats.dblHR) * oForwardTestStats.dblAveLossDollar))

        If oBackTestStats.fProfitFactor <> 0 Then
          oStatistics.mfDeviationProfitFactor = (oForwardTestStats.fProfitFactor - oBackTestStats.fProfitFactor) / oBackTestStats.fProfitFactor
        End If
      End If
    End With

  End Sub

  Private Sub CheckSettingsVersion(oIni As CIni)

  End Sub
#End Region

#Region "Log Functions"
  ''' <summary>
  ''' Opens in Append mode, which creates the file if it is missing, with ReadWrite sharing. The
  ''' file is opened and closed for every line, so each line is flushed as soon as it is written.
  ''' </summary>
  Public Shared Sub WriteLine(sPath As String, sLine As String)

    Dim sError As String = String.Empty

    Try
      Dim swWriter As StreamWriter = New StreamWriter(New FileStream(sPath, System.IO.FileMode.Append, System.IO.FileAccess.Write, FileShare.ReadWrite))

      swWriter.WriteLine(sLine)
      swWriter.Close()
    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try
  End Sub

  ''' <summary>
  ''' Truncates the log first when appending is off and a path is given. It then writes an
  ''' "Optimizing" line, using a separate wording when the strategy name is empty, followed by a
  ''' column-name line.
  ''' </summary>
  Public Shared Sub LogStatisticsHeader(sPath As String,
                                        bAppendToFile As Boolean,
                                        sStrategy As String,
                                        bPortSim As Boolean,
                                        aoBlock() As CBlock)

    Dim nIndex As Integer
    Dim swWriter As StreamWriter
    Dim sLine As String
    Dim sError As String = String.Empty

    Try
      If bAppendToFile = False Then
        If Not sPath Is Nothing AndAlso sPath.Length > 0 Then
          swWriter = New StreamWriter(New FileStream(sPath, System.IO.FileMode.Create, System.IO.FileAccess.Write, FileShare.ReadWrite))
          swWriter.Close()
        End If
      End If

      If sStrategy.Length = 0 Then
        ' All Strategies: this requires a different message for header logging.
        sLine = String.Format("Optimizing {0}; Logging statistics for 'All Strategies'", sStrategy)
      Else
        sLine = String.Format("Optimizing {0}", sStrategy)
      End If

      WriteLine(sPath, sLine)

      ' The return columns are labelled ROI for portfolio simulation and APR for order statistics,
      ' matching what GetResultDescription and GetPerformanceStats supply.
      Dim sReturn As String = IIf(bPortSim, "ROI", "APR")

      sLine = "Iteration, "
      sLine &= "BT NT, BT HR, BT PPT, BT Prof %, BT " & sReturn & ", BT WDD, BT ROI / WDD, BT Avg Win, BT Avg Loss, BT Avg Win / Avg Loss, BT St Dev, "
      sLine &= "FT NT, FT HR, FT PPT, FT Prof %, FT " & sReturn & ", FT WDD, FT ROI / WDD, FT Avg Win, FT Avg Loss, FT Avg Win / Avg Loss, FT St Dev, "
      sLine &= "FT/BT Deviation ROI/WDD, FT/BT Deviation " & sReturn & ", FT/BT Deviation PPT, FT/BT Deviation HR, FT/BT Deviation Avg Win, FT/BT Deviation Avg Win/Avg Loss, "

      ' The deviation labels already end with ", ", so the group labels follow directly; strategy
      ' "Trend" with types Entry and Exit gives "Trend.Entry, Trend.Exit".
      For nIndex = 0 To aoBlock.Length - 1
        sLine &= sStrategy & "." & aoBlock(nIndex).sType
        If nIndex < aoBlock.Length - 1 Then sLine &= ", "
      Next

      WriteLine(sPath, sLine)

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try
  End Sub

  ''' <summary>
  ''' Writes one data line in this order: the iteration, the BT results, the FT results, six
  ''' deviations formatted as percentages, and then the current strategy.uniqueID of each group
  ''' joined by "; ".
  ''' </summary>
  Public Shared Function LogStatistics(sOutputPath As String,
                                       aoBlocks() As CBlock,
                                       oStatistics As CStatistics,
                                       bPortSim As Boolean,
                                       nIteration As Integer) As Boolean

    Dim bSuccess As Boolean
    Dim nIndex As Integer
    Dim sBlocks As String
    Dim sBTResults As String
    Dim sFTResults As String
    Dim sDeviations As String
    Dim sError As String = String.Empty

    Try
      ' sBlocks starts as Nothing, which VB string concatenation treats as an empty string.
      For nIndex = 0 To aoBlocks.Length - 1
        sBlocks &= aoBlocks(nIndex).sCurrentStrategy & "." & aoBlocks(nIndex).sCurrentUniqueID
        If nIndex < aoBlocks.Length - 1 Then
          sBlocks &= "; "
        End If
      Next

      GetResultDescription(oStatistics.moBTEquityStatistics, bPortSim, sBTResults)
      GetResultDescription(oStatistics.moFTEquityStatistics, bPortSim, sFTResults)

      ' The "0.0%" format multiplies by 100, so -0.25 is written as "-25.0%". Each value,
      ' including the last, is followed by ", ".
      sDeviations &= Format(oStatistics.mfDeviationROIWDD, "0.0%") & ", "
      sDeviations &= Format(oStatistics.mfDeviationROI, "0.0%") & ", "
      sDeviations &= Format(oStatistics.mfDeviationPPT, "0.0%") & ", "
      sDeviations &= Format(oStatistics.mfDeviationHR, "0.0%") & ", "
      sDeviations &= Format(oStatistics.mfDeviationAvgWin, "0.0%") & ", "
      sDeviations &= Format(oStatistics.mfDeviationAvgWinAvgLoss, "0.0%") & ", "
      ' Field groups are joined by a comma and four spaces. The deviation text already ends with
      ' ", ", so only spaces come before the block list.
      WriteLine(sOutputPath, nIteration & ",    " & sBTResults & ",    " & sFTResults & ",    " & sDeviations & "    " & sBlocks)

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

    Return bSuccess
  End Function

  ''' <summary>
  ''' Measures either the back-test or the forward-test trades for longs and shorts combined.
  ''' Percent figures are divided by 100 into fractions: an average hit rate of 55 becomes 0.55.
  ''' fROI here holds the average APR, which matches the APR header label used when no simulation
  ''' method is set.
  ''' </summary>
  Public Shared Function GetPerformanceStats(oOrders As OTReportingEngine2016.COrders,
                                             bBackTest As Boolean) As CEquityStatistics

    Dim oStats As CEquityStatistics
    Dim tTradeType As enuTradeTypes
    Dim sError As String = String.Empty

    Try
      oStats = New CEquityStatistics
      tTradeType = enuTradeTypes.enuLongs Or enuTradeTypes.enuShorts
      oStats.dblHR = oOrders.AverageHitRate("", bBackTest, tTradeType) / 100
      oStats.fROI = oOrders.AverageAPR("", bBackTest, tTradeType) / 100
      oStats.fMaxDrawDownPercent = oOrders.WorstWDD("", bBackTest, tTradeType) / 100
      oStats.fAvgGainPercent = oOrders.AverageNetProfitPct("", bBackTest, tTradeType) / 100
      oStats.dblNetProfit = oOrders.AverageNetProfitPctSymbol("", bBackTest, tTradeType)
      oStats.fAvgDaysInTrade = oOrders.AverageTradeLength("", bBackTest, tTradeType)
      oStats.dblAvgWinDollar = oOrders.AverageProfitNotLoss("", bBackTest, tTradeType)
      oStats.dblAveLossDollar = oOrders.AverageLoss("", bBackTest, tTradeType)
      oStats.nNumberOfTrades = oOrders.NumberofTrades("", bBackTest, tTradeType)
      ' The Single literal forces fractional division: 30 profitable trades out of 50 gives 0.6.
      ' With no trades, the ratio is left unset.
      If oStats.nNumberOfTrades > 0 Then oStats.fWinLossRatio = (1.0! * oOrders.ProfitableTrades("", bBackTest, tTradeType)) / oStats.nNumberOfTrades
      oStats.fGainStandardDeviation = oOrders.StandardDeviation("", bBackTest, tTradeType)

      Return oStats

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' Runs one portfolio simulation pass. It sets the test period and a symbol-list trade source
  ''' taken from the signal watch list, and stores those parameters in the profile's
  ''' EquityParameters section before running. It then looks up the named method among the loaded
  ''' results and stores its statistics in the BT or FT slot, returning True. It returns False when
  ''' no statistics come back or no name matches.
  ''' </summary>
  Public Shared Function GetSimulationStats(oStatistics As CStatistics,
                                            bBackTest As Boolean,
                                            oOT As IOTWalkForward,
                                            oOTSW As IOTSignalWatch,
                                            sSimulationMethod As String) As Boolean

    Dim oData As CIni
    Dim oEquity As OTReportingEngine2016.CEquity
    Dim oEquityRunDetails() As CEquityRunDetails
    Dim nIndex As Integer
    Dim oEquityStats() As CEquityStatistics
    Dim dt As DataTable
    Dim nCnt As Integer
    Dim sError As String = String.Empty

    Try
      oData = New CIni(oOT.ProfileDBPath, "INI")

      ' ----- Set the Backtest/Forwardtest Date Ranges
      If bBackTest Then
        oStatistics.moEquityParameters.nTestPeriod = enuSimulationPeriod.enuBackTest
      Else
        oStatistics.moEquityParameters.nTestPeriod = enuSimulationPeriod.enuForwardTest
      End If

      oStatistics.moEquityParameters.nTradeSource = enuSymbolSource.enuSymbolList
      oStatistics.moEquityParameters.sList = oOTSW.FLList

      oEquity = New OTReportingEngine2016.CEquity(goDBResults)

      ' The parameters are written and then loaded back from the profile database before RunToDo
      ' starts the simulation.
      oEquity.SaveEquityParameters(oData, "EquityParameters", oStatistics.moEquityParameters, dt)
      oEquity.LoadEquityParameters(oData, "EquityParameters", dt)
      oData.Dispose()

      oOT.RunToDo(False, False, False, False, False, False, False, False, False, False, False, True, True)

      ' Load statistics
      nCnt = oEquity.LoadEquityResults(goDBResults, oEquity.SimulationMethods, oEquityRunDetails, oEquityStats)
      If Not oEquityStats Is Nothing AndAlso oEquityStats.Length > 0 Then
        For nIndex = 0 To oEquityStats.Length - 1
          ' The statistics array is indexed in step with SimulationMethods, and the name match
          ' ignores case.
          If StrComp(oEquity.SimulationMethods(nIndex).Name, sSimulationMethod, vbTextCompare) = 0 Then
            If bBackTest Then
              oStatistics.moBTEquityStatistics = oEquityStats(nIndex)
            Else
              oStatistics.moFTEquityStatistics = oEquityStats(nIndex)
            End If
            Return True
          End If
        Next
      End If

      Return False
    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try
  End Function

#End Region

  ''' <summary>
  ''' Formats eleven values into sResults through the template given to TL. ROI, drawdown and
  ''' return/drawdown are filled only for portfolio simulation; otherwise they stay 0 and slot %4
  ''' carries the net-profit figure. Fractions are multiplied by 100, so a hit rate of 0.55 prints
  ''' as "55.00". The win and loss slots get a "$" prefix under simulation and a "%" suffix
  ''' otherwise.
  ''' </summary>
  Public Shared Sub GetResultDescription(oEquityStats As DrasaDex.CEquityStatistics,
                                         bPortSim As Boolean,
                                         ByRef sResults As String)

    Dim nTotalTrades As Integer
    Dim fAvgWinDollar As Single
    Dim fAveLossDollar As Single
    Dim fWinLoss As Single
    Dim dblAvgNetProfitPct As Single
    Dim dblAvgProfitPct As Single
    Dim fHitRate As Single
    Dim dblROI As Single
    Dim dblMaxDDPct As Single
    Dim dblReturnDDRatio As Single
    Dim dblSTDEV As Single
    Dim sError As String = String.Empty

    Try
      With oEquityStats

        nTotalTrades = .nNumberOfTrades
        dblAvgNetProfitPct = .fAvgGainPercent
        fHitRate = .dblHR

        If bPortSim Then
          dblROI = .fROI
          dblMaxDDPct = .fMaxDrawDownPercent
          dblReturnDDRatio = .fReturnDrawDownRatio
        Else
          dblAvgProfitPct = .dblNetProfit
        End If

        fAvgWinDollar = .dblAvgWinDollar
        fAveLossDollar = .dblAveLossDollar
        ' The win/loss ratio is |AvgWin / AvgLoss| and stays 0 when the average loss is 0; a win
        ' of 150 and a loss of -100 give 1.50.
        If .dblAveLossDollar <> 0 Then fWinLoss = Math.Abs(CSng(.dblAvgWinDollar / .dblAveLossDollar))
        dblSTDEV = .fGainStandardDeviation
      End With

      sResults = TL("%1, %2%, %3%, %4%, %5%, %6%, %7, " &
                    CStr(IIf(bPortSim, "$%8", "%8%")) &
                    ", " & CStr(IIf(bPortSim, "$%9", "%9%")) &
                    ", %10, %11",
                    Format(nTotalTrades, "0"),
                    Format((fHitRate * 100), "0.00"),
                    Format((dblAvgNetProfitPct * 100), "0.00"),
                    Format(dblAvgProfitPct, "0.00"),
                    Format((dblROI * 100), "0.00"),
                    Format((dblMaxDDPct * 100), "0.00"),
                    Format(dblReturnDDRatio, "0.00"),
                    Format(fAvgWinDollar, "0.00"),
                    Format(fAveLossDollar, "0.00"),
                    Format(fWinLoss, "0.00"),
                    Format(dblSTDEV, "0.00"))

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf &
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
    End Try

  End Sub

End Class
