' Runs a parameter search over a trading strategy: an optimizer object proposes parameter values,
' each combination is analyzed, and back-test (BT) and forward-test (FT) statistics are computed,
' written as a CSV line and handed back to the optimizer as fitness. The setup (parameter list,
' pause state, iteration count, optimizer settings) lives in an INI section of a results file. The
' same file, opened as a database, holds a PeriodSettings table of candidate timeframes and a
' Statistics table that LoadExperiment and SaveExperiment read and write. Execute backs up the
' strategy and profile files and loops AnalyzeStrategy until the optimizer stops, the permutation
' count is reached or the Stopped or Paused flag is set, then restores the files in its Finally
' block. mdblPermutations, set by CalculateStrategyPermutations or the Permutations property,
' bounds that loop, so one of them has to run before Execute.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Imports dao
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Holds one experiment's state. A caller sets Strategy, SimulationMethod, the period properties
''' and Optimizer, calls LoadExperiment or InitializeDataTables and then
''' CalculateStrategyPermutations, and finally Execute; the Stopped and Paused properties are how a
''' caller ends a run early.
''' </summary>
Public Class CExperiment
    ''' <summary>
    ''' Raised once per successful iteration from AnalyzeStrategy, with the statistics just computed
    ''' and the 1-based iteration number.
    ''' </summary>
    Public Event Progress(ByVal oStatistics As CStatistics, ByVal nIteration As Long)
    ''' <summary>
    ''' Raised with bInitialize True once at the start of Execute, carrying the iteration the run
    ''' resumes from (0 for a fresh run), then with False after each completed iteration.
    ''' </summary>
    Public Event StatusBarUpdate(ByVal nIteration As Long, ByVal bInitialize As Boolean)
    ''' <summary>
    ''' Raised from Execute's Finally block whenever neither the Stopped nor the Paused flag is set,
    ''' which includes a run ended by an iteration whose statistics failed.
    ''' </summary>
    Public Event StatusComplete()

    Public Const SWDIR As String = "\StrategyWizard"
    ''' <summary>
    ''' Name of the timeframe table in both the results file and profile files; the SQL text
    ''' elsewhere spells the name out, so renaming it means changing those strings too.
    ''' </summary>
    Public Const PERIOD_TABLE As String = "PeriodSettings"
    ''' <summary>
    ''' One row per iteration; its columns come from InitializeDataTables or, for a reloaded
    ''' experiment, from the stored Statistics table, and SaveExperiment maps them back to table
    ''' columns.
    ''' </summary>
    Public mdtStatistics As System.Data.DataTable
    ''' <summary>
    ''' Results file path; the file holds the INI section of the setup and, opened as a database,
    ''' the PeriodSettings and Statistics tables.
    ''' </summary>
    Private msPath As String
    Private moOptimizer As COptimizerBase
    ''' <summary>
    ''' Ordered list of searched parameters; when a timeframe parameter is present AddParam keeps it
    ''' last, and many methods read the last entry to decide whether timeframes are being optimized.
    ''' </summary>
    Public maoParameters As CParam()
    ''' <summary>
    ''' Candidate timeframes; a timeframe parameter's value is an index into this array, so its
    ''' order (Periodicity, then Compression, when loaded from the file) fixes what each value
    ''' means.
    ''' </summary>
    Public maoPeriods() As CPeriod
    ''' <summary>
    ''' Count of completed analyses; it is saved on pause so a resumed run continues the numbering.
    ''' </summary>
    Private mnIteration As Integer
    Private msStrategy As String
    Private msSimulationMethod As String
    ''' <summary>
    ''' Current analysis period; Execute builds a CPeriod from these five fields and replaces them
    ''' with the selected timeframe's values whenever that timeframe changes.
    ''' </summary>
    Private mnPeriodicity As DrasaDex.enuPeriodicity
    Private mnCompression As Short
    Private mnBasePeriodicity As DrasaDex.enuPeriodicity
    Private mnBaseCompression As Short
    Private msPeriodParameters As String
    ''' <summary>
    ''' Description of the current period, written in place of the timeframe parameter's value on
    ''' each CSV line.
    ''' </summary>
    Private msPeriodDescription As String
    Private msCSVOutputPath As String
    Private mbAppendToFile As Boolean
    Private mbAutomaticFile As Boolean
    ''' <summary>
    ''' Flags checked between and within iterations; setting either from outside makes Execute leave
    ''' its loop after the current step.
    ''' </summary>
    Private mbStopped As Boolean
    Private mbPaused As Boolean
    ''' <summary>
    ''' Product of the value counts of all parameters; Execute stops once mnIteration reaches it.
    ''' </summary>
    Private mdblPermutations As Double
    ''' <summary>
    ''' Set once the profile has been closed and reopened for a run, so later runs on the same
    ''' instance skip that reopen unless a timeframe change forces one.
    ''' </summary>
    Private mbSavedSetup As Boolean

    ''' <summary>
    ''' Builds an empty statistics table whose column order is iteration, parameter text, optional
    ''' timeframe, BT metrics, FT metrics, FT/BT deviations and one Single column per parameter.
    ''' Profit-factor columns and the Timeframe column are added only when the goSecurity
    ''' authorization check allows it, so the column set depends on authorization as well as on the
    ''' parameters.
    ''' </summary>
    Public Sub InitializeDataTables()
        Dim sProcName As String = "InitializeDataTables"
        Dim nCount As Integer
        Dim sError As String = String.Empty

        Try
            mdtStatistics = New System.Data.DataTable()
            ' Iteration is Int32 and becomes an INT column when SaveExperiment rebuilds the stored
            ' table.
            mdtStatistics.Columns.Add("Iteration", System.Type.GetType("System.Int32"))
            mdtStatistics.Columns.Add("Parameters", System.Type.GetType("System.String"))
            ' The Timeframe text column exists only when the last parameter is a timeframe;
            ' CreateStrategy reads it under the same condition.
            If goSecurity.AuthorizedStrategyWizard3() AndAlso maoParameters IsNot Nothing AndAlso _
                    maoParameters.Length > 0 AndAlso maoParameters(maoParameters.Length - 1).bTimeframe Then mdtStatistics.Columns.Add("Timeframe", System.Type.GetType("System.String"))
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
            ' The profit-factor columns in the BT, FT and deviation groups share one authorization
            ' check, so all three appear or none does.
            If goSecurity.AuthorizedStrategyWizard3() Then mdtStatistics.Columns.Add("BT Profit Factor", System.Type.GetType("System.Single"))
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
            If goSecurity.AuthorizedStrategyWizard3() Then mdtStatistics.Columns.Add("FT Profit Factor", System.Type.GetType("System.Single"))
            mdtStatistics.Columns.Add("FT/BT Deviation ROI/WDD", System.Type.GetType("System.Single"))
            mdtStatistics.Columns.Add("FT/BT Deviation ROI", System.Type.GetType("System.Single"))
            mdtStatistics.Columns.Add("FT/BT Deviation PPT", System.Type.GetType("System.Single"))
            mdtStatistics.Columns.Add("FT/BT Deviation HR", System.Type.GetType("System.Single"))
            mdtStatistics.Columns.Add("FT/BT Deviation Avg Win", System.Type.GetType("System.Single"))
            mdtStatistics.Columns.Add("FT/BT Deviation Avg Win/Avg Loss", System.Type.GetType("System.Single"))
            If goSecurity.AuthorizedStrategyWizard3() Then mdtStatistics.Columns.Add("FT/BT Deviation Profit Factor", System.Type.GetType("System.Single"))

            ' Parameter values are stored under "Param 0", "Param 1" and so on in parameter order;
            ' CreateStrategy reads them back by these names, and for a timeframe parameter the
            ' stored number is the index into maoPeriods.
            For nCount = 0 To maoParameters.Length - 1
                mdtStatistics.Columns.Add("Param " & nCount, System.Type.GetType("System.Single"))
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
            ' Exceptions that pass FilterNativeException are logged rather than rethrown, so a
            ' failure leaves mdtStatistics with only the columns added so far.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns one row of results into a saved strategy: the base strategy file is copied to a new
    ''' name, the row's parameter values are applied to the copy, and its settings are saved. When
    ''' the timeframe parameter is present and authorization is granted, it also copies the current
    ''' profile under a name the user enters and writes the row's timeframe into that copy.
    ''' </summary>
    Public Sub CreateStrategy(ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, ByVal oRow As System.Data.DataRowView)
        Dim sProcName As String = "CreateStrategy"
        Dim oParams() As CParam
        Dim bOK As Boolean
        Dim nPC As Integer
        Dim oIni As CIni
        Dim sSourcePath As String
        Dim oPeriod As CPeriod
        Dim sCopiedProfilePath As String
        Dim sStrategyFilename, sStrategy As String
        Dim sError As String = String.Empty

        Try
            ' GetNewPath supplies the new file name and strategy name; when it returns False
            ' nothing is created.
            If Not OTVotingEngine2016.CStrategyManager.GetNewPath(msStrategy, "All Strategies", sStrategyFilename, sStrategy) Then Exit Sub

            ' Clones keep the experiment's own parameters untouched; only the copies are pointed
            ' at the new strategy.
            ReDim oParams(maoParameters.Length - 1)
            For nPC = 0 To maoParameters.Length - 1
                oParams(nPC) = maoParameters(nPC).Clone
                ' Setting the first path part to the new strategy's name points each copied
                ' parameter at the new strategy before ApplyParameters runs.
                oParams(nPC).asParam(0) = sStrategy
                ' Row column "Param n" holds parameter n's value; for example, a row with Param 0
                ' = 14 gives the first copy an fValue of 14.
                oParams(nPC).fValue = CSng(oRow("Param " & nPC.ToString))
            Next
            ' The source is the base strategy's .ots file in the application's Strategies folder.
            sSourcePath = AppPath() & "\Strategies\" & msStrategy & ".ots"

            'Create the new strategy
            FileCopy(sSourcePath, sStrategyFilename)
            ' The copy is added to the manager only long enough to apply the values and save them,
            ' then removed again, so the manager's loaded strategies are unchanged afterwards.
            oStrategyMgr.AddStrategy(sStrategyFilename)
            COptimizerBase.ApplyParameters(oParams, oStrategyMgr)
            oStrategyMgr.Strategy(sStrategy).SaveSettings(sStrategyFilename, False)
            oStrategyMgr.RemoveStrategy(sStrategyFilename)

            ' Without this authorization the profile step is skipped and only the strategy file is
            ' created.
            If Not goSecurity.AuthorizedStrategyWizard3() Then Exit Sub

            If maoParameters(maoParameters.Length - 1).bTimeframe Then
                While Not bOK
                    ' The prompt repeats until the name is empty or CProfile.ValidateProfileName
                    ' accepts it; the default is the current profile name joined to the row's
                    ' Timeframe text with a hyphen.
                    sCopiedProfilePath = Trim(InputBox(TL("Enter a name for the profile."), "Save As", goProfile.Name & "-" & CStr(oRow("Timeframe"))))
                    bOK = sCopiedProfilePath.Length = 0 OrElse CProfile.ValidateProfileName(sCopiedProfilePath)
                End While
                ' An empty name cancels the profile copy.
                If sCopiedProfilePath.Length = 0 Then Exit Sub
                ' The entered name becomes a new .otp file in the PROFILES folder, created as a
                ' byte copy of the current profile.
                sCopiedProfilePath = AppPath() & "\PROFILES\" & sCopiedProfilePath & ".otp"
                FileCopy(AppPath() & "\PROFILES\" & goProfile.Name & ".otp", sCopiedProfilePath)

                ' The last parameter's stored value is the timeframe index; for example, Param 3 =
                ' 2 in a four-parameter experiment selects maoPeriods(2).
                oPeriod = maoPeriods(CInt(oRow("Param " & (maoParameters.Length - 1).ToString)))

                'Save the period settings to the copied profile
                DoAddPC(oPeriod, sCopiedProfilePath)

                'Now open the copied profile
                oIni = New CIni(sCopiedProfilePath, "Ini")
                ' The new strategy is registered in the copied profile's Strategies section with
                ' the value True.
                oIni.SaveData("Strategies", sStrategy, True)
                ' The copied profile's mode is written as "EOD" when the period's BasePeriodicity,
                ' as an integer, is 2 or more and as "RT" otherwise.
                oIni.SaveData("Profile Description", "Mode:", CStr(IIf(CInt(oPeriod.BasePeriodicity) >= 2, "EOD", "RT")))
                oIni.Dispose()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies together the number of values each parameter can take: NumSteps + 1 for an
    ''' ordinary parameter and the number of periods for a timeframe. For example, parameters with
    ''' NumSteps 4 and 2 plus a timeframe over three periods give 5 × 3 × 3 = 45. With no parameters
    ''' the result stays 1, and a timeframe while maoPeriods is Nothing contributes no factor. The
    ''' product is kept in a Double and also stored in mdblPermutations, which bounds Execute's
    ''' loop.
    ''' </summary>
    Friend Function CalculateStrategyPermutations() As Double
        Dim nCount As Integer

        mdblPermutations = 1
        If maoParameters IsNot Nothing Then
            For nCount = 0 To maoParameters.Length - 1
                If maoParameters(nCount).bTimeframe Then
                    If maoPeriods IsNot Nothing Then
                        mdblPermutations *= maoPeriods.Length
                    End If
                Else
                    mdblPermutations *= maoParameters(nCount).NumSteps + 1
                End If
            Next
        End If
        CalculateStrategyPermutations = mdblPermutations
    End Function

    ''' <summary>
    ''' Restores an experiment from the results file named in the global settings: first the INI
    ''' section (parameters, pause state, iteration and optimizer settings), then, through a JET
    ''' database connection to the same file, the timeframe list and the stored statistics.
    ''' moOptimizer must already be set, because its LoadSettings is called here.
    ''' </summary>
    Public Sub LoadExperiment()
        Dim sProcName As String = "LoadExperiment"
        Dim oOldRow As System.Data.DataRow
        Dim sSQL As String
        Dim oConn As CADOConnection
        Dim oIni As CIni
        Dim nCount As Integer
        Dim dt As System.Data.DataTable = Nothing
        Dim sError As String = String.Empty

        Try
            ' The global ResultsPath entry chooses the file; a missing entry or an empty value
            ' falls back to the default .otd file under the application folder.
            msPath = goGlobals.goIni.LoadData("Strategy Wizard", "ResultsPath", AppPath() & "\StrategyWizard\StrategyWizard.otd")
            If msPath.Length = 0 Then msPath = AppPath() & "\StrategyWizard\StrategyWizard.otd"

            'Load the parameter definition structure
            oIni = New CIni(msPath, "Ini")
            ' Old parameter names are rewritten before the parameters are loaded, so CParam.Load
            ' sees the current names.
            CheckSettingsVersion(oIni)
            ' NumParam sizes the array; a missing entry gives 0, and ReDim with an upper bound of
            ' -1 produces an empty array rather than Nothing.
            ReDim maoParameters(oIni.LoadData("Strategy Wizard", "NumParam", 0) - 1)
            For nCount = 0 To maoParameters.Length - 1
                maoParameters(nCount) = New CParam
                ' Each parameter reads its own keys under "Param n" in the same section that
                ' SaveExperiment writes.
                maoParameters(nCount).Load(oIni, "Strategy Wizard", "Param " & nCount)
            Next
            mbPaused = oIni.LoadData("Strategy Wizard", "Paused", False)
            ' The current mnIteration is the default, so a file without an Iteration entry leaves
            ' the count as it was.
            mnIteration = oIni.LoadData("Strategy Wizard", "Iteration", mnIteration)
            moOptimizer.LoadSettings(oIni, maoParameters, mnIteration)
            oIni.Dispose()

            ' The same file is opened as a database for its tables after the INI handle has been
            ' released.
            oConn = New CADOConnection(CADOConnection.FormatDSNJET(msPath))
            oConn.Open()

            ' A results file without the PeriodSettings table gets one here, filled from the open
            ' profile so the experiment has timeframes to choose from.
            If Not oConn.TableExists(PERIOD_TABLE) Then
                'This code is used by StrategyWizard 1 and 2 upgrade to StrategyWizard 3.
                CreatePeriodsTable(oConn)
                ' The results connection is closed and disposed before oConn is reused for the
                ' profile file, and it is reopened afterwards for the inserts.
                oConn.Close()
                oConn.Dispose()

                ' The period rows are copied from the currently open profile's .otp file; a profile
                ' without that table has its data periods in the program's (goVote), which SaveExperiment writes.
                oConn = New CADOConnection(CADOConnection.FormatDSNJET(AppPath() & "\PROFILES\" & goProfile.Name & ".otp"))
                oConn.Open()
                ' In the goVote branch dt stays Nothing, so nothing is inserted; the cloned
                ' periods in maoPeriods then survive the read below, which finds an empty table.
                If oConn.TableExists(PERIOD_TABLE) Then dt = GetDataPeriods(oConn) Else maoPeriods = Enumerable.Range(0, goVote.NumPeriods).Select(Function(i) goVote.Period(i).Clone()).ToArray()
                oConn.Close()
                oConn.Dispose()

                oConn = New CADOConnection(CADOConnection.FormatDSNJET(msPath))
                oConn.Open()
                'Add all of the periodsettings to the Strategy Wizard period table.
                If dt IsNot Nothing Then
                    For nCount = 0 To dt.Rows.Count - 1
                        oOldRow = dt.Rows(nCount)
                        ' Each profile row is copied column for column; Description and Parameters
                        ' are processed before being placed in quotes, and a null Parameters value
                        ' becomes an empty string.
                        sSQL = "INSERT INTO [PeriodSettings] ([Periodicity], [Compression], [Description], [Bars], [BasePeriodicity], [BaseCompression], [Parameters]) VALUES (" & CStr(oOldRow("Periodicity")) & _
                            ", " & CInt(oOldRow("Compression")) & _
                            ", '" & SQLFixup(CStr(oOldRow("Description"))) & _
                            "', " & CStr(oOldRow("Bars")) & _
                            ", " & CInt(oOldRow("BasePeriodicity")) & _
                            ", " & CStr(oOldRow("BaseCompression")) & _
                            ", '" & SQLFixup(CStr(ScreenForNull(oOldRow("Parameters"), ""))) & "')"
                        oConn.ExecuteNonQuery(sSQL)
                    Next
                End If
            End If

            ' Periods are read in Periodicity, then Compression order, and maoPeriods is rebuilt
            ' in that order, so the row position becomes the timeframe index.
            dt = GetDataPeriods(oConn)
            ' An empty table leaves maoPeriods as it was, including Nothing for a new experiment.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                If dt IsNot Nothing Then dt.Dispose()
                dt = Nothing
            Else
                For nCount = 0 To dt.Rows.Count - 1
                    ' ReDim Preserve grows the array one row at a time; each slot up to nCount is
                    ' then filled with a new CPeriod built from its row.
                    ReDim Preserve maoPeriods(nCount)
                    maoPeriods(nCount) = New CPeriod
                    maoPeriods(nCount).Initialize(CInt(dt.Rows(nCount)("Periodicity")), CShort(dt.Rows(nCount)("Compression")), CInt(dt.Rows(nCount)("BasePeriodicity")), CShort(dt.Rows(nCount)("BaseCompression")), CStr(ScreenForNull(dt.Rows(nCount)("Parameters"), "")))
                    maoPeriods(nCount).Description = CStr(dt.Rows(nCount)("Description"))
                    ' Every loaded period is marked for analysis, and its Bars column becomes
                    ' MinRecs.
                    maoPeriods(nCount).Analyze = True
                    maoPeriods(nCount).MinRecs = CInt(dt.Rows(nCount)("Bars"))
                Next
            End If

            ' Stored statistics come back sorted by Iteration; a file without that table gets
            ' fresh columns from InitializeDataTables, which relies on maoParameters having been
            ' loaded above.
            If oConn.TableExists("Statistics") Then
                sSQL = "SELECT * FROM [Statistics] ORDER BY [Iteration] ASC"
                mdtStatistics = oConn.GetDataTable(sSQL, "Statistics")
            Else
                InitializeDataTables()
            End If

            oConn.Close()
            oConn.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns all timeframe rows of the connected file ordered by Periodicity, then Compression;
    ''' LoadExperiment depends on this order to map indexes to periods.
    ''' </summary>
    Private Function GetDataPeriods(ByVal oConn As CADOConnection) As System.Data.DataTable
        Dim sSQL As String

        sSQL = "SELECT Description, Bars, Periodicity, Compression, BasePeriodicity, BaseCompression, Parameters FROM PeriodSettings ORDER BY Periodicity ASC, Compression ASC"
        Return oConn.GetDataTable(sSQL, PERIOD_TABLE)
    End Function

    ''' <summary>
    ''' Drops any existing PeriodSettings table and creates it empty, so every call discards
    ''' previous rows; SaveExperiment relies on this to rewrite the whole list.
    ''' </summary>
    Private Sub CreatePeriodsTable(ByVal oConn As CADOConnection)
        Dim sSQL As String

        If oConn.TableExists(PERIOD_TABLE) Then
            sSQL = "DROP TABLE PeriodSettings"
            oConn.ExecuteNonQuery(sSQL)
        End If

        ' Description and Parameters are limited to 255 characters by the TEXT(255) columns.
        sSQL = "CREATE TABLE [PeriodSettings] ([Description] TEXT(255), [Bars] INT, [Periodicity] INT, [Compression] INT, [BasePeriodicity] INT, [BaseCompression] INT, [Parameters] TEXT(255))"
        oConn.ExecuteNonQuery(sSQL)
    End Sub

    ''' <summary>
    ''' Saves to the current results path; the two-argument overload handles its own exceptions, and
    ''' this wrapper filters any that still escape.
    ''' </summary>
    Public Sub SaveExperiment(ByVal bReSave As Boolean)
        Dim sProcName As String = "SaveExperiment"
        Dim sError As String = String.Empty

        Try
            SaveExperiment(bReSave, msPath)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the experiment to sPath and makes sPath the global ResultsPath, so a later
    ''' LoadExperiment reads this file. The INI section is written first, then the PeriodSettings
    ''' table is recreated from maoPeriods, then the statistics are stored. With bReSave True the
    ''' Statistics table is dropped and rebuilt from mdtStatistics' columns; with False,
    ''' mdtStatistics is passed to oConn.Update against the table as it stands.
    ''' </summary>
    Public Sub SaveExperiment(ByVal bReSave As Boolean, ByVal sPath As String)
        Dim sProcName As String = "SaveExperiment"
        Dim oConn As CADOConnection = Nothing
        Dim nCount As Integer
        Dim nCol As Integer
        Dim oIni As CIni
        Dim sSQL As String
        Dim sError As String = String.Empty

        Try
            oIni = New CIni(sPath, "Ini")
            ' The global entry changes but msPath does not, so this instance keeps its current
            ' Path until SetPath or LoadExperiment changes it.
            goGlobals.goIni.SaveData("Strategy Wizard", "ResultsPath", sPath)

            'Save the parameter definition structure
            oIni.SaveData("Strategy Wizard", "NumParam", maoParameters.Length)
            For nCount = 0 To maoParameters.Length - 1
                maoParameters(nCount).Save(oIni, "Strategy Wizard", "Param " & nCount)
            Next
            ' Pause state and iteration count let a later LoadExperiment and Execute resume the
            ' run instead of restarting it.
            oIni.SaveData("Strategy Wizard", "Paused", mbPaused)
            oIni.SaveData("Strategy Wizard", "Iteration", mnIteration)
            ' The optimizer writes its own settings into the same INI object, which LoadExperiment
            ' hands back through LoadSettings.
            moOptimizer.SaveSettings(oIni, maoParameters, mnIteration)
            oIni.Dispose()

            oConn = New CADOConnection(CADOConnection.FormatDSNJET(sPath))
            oConn.Open()
            ' The period table is rebuilt on every save, including the save Execute makes when
            ' resuming a paused run.
            CreatePeriodsTable(oConn)

            ' With maoPeriods Nothing the recreated table stays empty.
            If maoPeriods IsNot Nothing Then
                For nCount = 0 To maoPeriods.Length - 1
                    With maoPeriods(nCount)
                        ' MinRecs is written to the Bars column, the reverse of the mapping in
                        ' LoadExperiment.
                        sSQL = "INSERT INTO [PeriodSettings] ([Periodicity], [Compression], [Description], [Bars], [BasePeriodicity], [BaseCompression], [Parameters]) VALUES (" & CInt(.Periodicity) & _
                            ", " & CInt(.Compression) & _
                            ", '" & SQLFixup(.Description) & _
                            "', " & .MinRecs & _
                            ", " & CInt(.BasePeriodicity) & _
                            ", " & CInt(.BaseCompression) & _
                            ", '" & SQLFixup(.Parameters) & "')"
                        oConn.ExecuteNonQuery(sSQL)
                    End With
                Next
            End If

            If mdtStatistics IsNot Nothing Then
                If bReSave Then
                    If oConn.TableExists("Statistics") Then
                        oConn.ExecuteNonQuery("DROP TABLE [Statistics]")
                    End If
                    'Create the table from the statistics columns.
                    sSQL = "CREATE TABLE [Statistics] ("
                    ' Each DataTable column becomes a table column of the same name in the same
                    ' order, with String as TEXT(255), Single as SINGLE and Int16 or Int32 as INT.
                    For nCol = 0 To mdtStatistics.Columns.Count - 1
                        If mdtStatistics.Columns(nCol).DataType Is GetType(String) Then
                            sSQL &= "[" & mdtStatistics.Columns(nCol).ColumnName & "] TEXT(255)"
                        ElseIf mdtStatistics.Columns(nCol).DataType Is GetType(Single) Then
                            sSQL &= "[" & mdtStatistics.Columns(nCol).ColumnName & "] SINGLE"
                        ElseIf mdtStatistics.Columns(nCol).DataType Is GetType(Int16) Then
                            sSQL &= "[" & mdtStatistics.Columns(nCol).ColumnName & "] INT"
                        ElseIf mdtStatistics.Columns(nCol).DataType Is GetType(Int32) Then
                            'Int32 columns are stored as INT too, otherwise the field would get no type
                            'and the table structure would be invalid.
                            sSQL &= "[" & mdtStatistics.Columns(nCol).ColumnName & "] INT"
                        End If
                        ' A comma follows every column except the last; for example, three columns
                        ' give "([Iteration] INT, [Parameters] TEXT(255), [BT NT] INT)".
                        If nCol < mdtStatistics.Columns.Count - 1 Then sSQL &= ", "
                    Next
                    sSQL &= ")"
                    oConn.ExecuteNonQuery(sSQL)
                    ' For the new, empty table the update is given
                    ' CADOConnection.CopyAdd(mdtStatistics) rather than the table itself.
                    oConn.Update(CADOConnection.CopyAdd(mdtStatistics), "SELECT * FROM [Statistics]")
                Else
                    ' This path assumes a Statistics table already exists in the file.
                    oConn.Update(mdtStatistics, "SELECT * FROM [Statistics]")
                End If
            End If
            oConn.Close()
            oConn.Dispose()
            ' Clearing oConn keeps the Finally block from disposing it a second time; after an
            ' exception that block disposes the connection still held.
            oConn = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        Finally
            If oConn IsNot Nothing Then oConn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Changes the results path and records it globally; blank or whitespace-only input is ignored,
    ''' so Path keeps its previous value.
    ''' </summary>
    Public Sub SetPath(ByVal sPath As String)
        Dim sProcName As String = "SetPath"
        Dim sError As String = String.Empty

        Try
            sPath = sPath.Trim
            If sPath.Length > 0 Then
                msPath = sPath
                goGlobals.goIni.SaveData("Strategy Wizard", "ResultsPath", msPath)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' The results file used by LoadExperiment and the one-argument SaveExperiment.
    ''' </summary>
    Public ReadOnly Property Path() As String
        Get
            Dim sProcName As String = "ReadOnly Property Path"
            Dim sError As String = String.Empty

            Try
                Path = msPath

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the search for msStrategy in the given profile. After validating input it copies the
    ''' strategy file, and for timeframe runs the profile file, to "SW_" backups, then loops: choose
    ''' the timeframe, analyze, advance the iteration, ask the optimizer for the next values. The
    ''' Finally block puts the backups back over the originals and reloads the strategy, so files
    ''' changed during the run are restored even when the loop exits early or throws.
    ''' </summary>
    Friend Sub Execute(ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, ByVal oOT As DrasaDex.IOTWalkForward, ByVal oOTSW As DrasaDex.IOTSignalWatch, ByVal sProfileName As String, ByVal tSettings As DrasaDex.TypeAnalyzeSettings, ByVal bOptimizeTimeframe As Boolean)
        Dim sStrategyPath As String
        Dim sStrategy As String
        Dim bStocks As Boolean
        Dim oPeriod As CPeriod
        Dim sStrategiesPath, sProfilesPath As String, oIni As CIni
        Dim nOldPeriod As Integer
        Dim oEquity As OTReportingEngine2016.CEquity
        Dim oEquityParams As DrasaDex.CEquityParameters
        Dim dtSimulations As System.Data.DataTable
        Dim sOrigStrategyFN As String
        Dim sTempStrategyFN As String
        Dim sOrigProfileFN As String
        Dim sTempProfileFN As String

        oIni = New CIni(oOT.ProfileDBPath, "INI")
        oEquity = New OTReportingEngine2016.CEquity(goDBResults)
        ' Results for the profile live in its .otr file under RESULTS; AnalyzeStrategy deletes the
        ' strategy's results there after each iteration, and the Finally block passes the path to
        ' LoadSettings.
        sStrategyPath = AppPath() & "\RESULTS\" & sProfileName & ".otr"
        ' Nothing has been copied or changed on these early exits, so no backup has to be
        ' restored.
        If maoParameters Is Nothing OrElse maoParameters.Length <= 0 Then
            MsgBox("No parameters were added for Strategy Wizard to search", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Strategy Wizard")
            oIni.Dispose()
            Exit Sub
        End If

        ' The profile counts as stocks when its Mode entry equals "Stocks" ignoring case; a
        ' missing entry defaults to "Stocks".
        If StrComp(oIni.LoadData("Profile Description", "Mode:", "Stocks"), "Stocks", vbTextCompare) = 0 Then bStocks = True

        ' Equity parameters come from the profile's INI at oOT.ProfileDBPath and are labelled with
        ' the profile name; CalculateStatistics later copies the current period into them.
        oEquityParams = oEquity.LoadEquityParameters(oIni, "EquityParameters", dtSimulations)
        oEquityParams.sProfile = sProfileName
        oIni.Dispose()

        ' A timeframe run without periods is refused here, because the loop indexes maoPeriods.
        If Not oStrategyMgr.StrategyLoaded(msStrategy) Then
            MsgBox("Strategy " & "'" & msStrategy & "'" & " is not enabled in this profile!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Invalid strategy")
            Exit Sub
        End If
        If bOptimizeTimeframe AndAlso maoPeriods Is Nothing Then
            MsgBox("No timeframes specified!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Invalid timeframes")
            Exit Sub
        End If

        sStrategy = msStrategy
        ' The CSV header is written, or appended, before the first iteration; a non-empty
        ' SimulationMethod switches the column labels to their portfolio-simulation form.
        LogStatisticsHeader(msCSVOutputPath, mbAppendToFile, msStrategy, msSimulationMethod.Length > 0, maoParameters)

        'Backup the strategy and Profile file before any changes are made in case Strategy Wizard terminates abruptly.
        sStrategiesPath = AppPath() & "\Strategies\"
        sOrigStrategyFN = sStrategiesPath & msStrategy & ".ots"
        ' The backup sits next to the original with an "SW_" prefix, and the Finally block renames
        ' it back.
        sTempStrategyFN = sStrategiesPath & "SW_" & msStrategy & ".ots"
        FileCopy(sOrigStrategyFN, sTempStrategyFN)
        sProfilesPath = AppPath() & "\PROFILES\"
        ' Only timeframe runs back up the profile, because only they rewrite its period settings
        ' and mode; sOrigProfileFN and sTempProfileFN stay unset otherwise and are read in the
        ' Finally block only under the same flag.
        If bOptimizeTimeframe Then
            sOrigProfileFN = sProfilesPath & sProfileName & ".otp"
            sTempProfileFN = sProfilesPath & "SW_" & sProfileName & ".otp"
            ' Floating charts are closed before the profile is reopened or copied.
            goOTProcessCallback.CloseFloatingCharts()
            If Not mbSavedSetup Then
                oOTSW.CloseProfile()
                oOTSW.OpenProfile(sProfileName, True, True) 'Bypasses CloseFLS
                mbSavedSetup = True
            End If
            FileCopy(sOrigProfileFN, sTempProfileFN)
        Else
            ' Without timeframe optimization the reopen happens only for a profile whose mode is
            ' not EOD, and again only once per instance.
            If goProfile.ProfileMode <> enuProfileMode.enuEOD AndAlso Not mbSavedSetup Then
                oOTSW.CloseProfile()
                oOTSW.OpenProfile(sProfileName, True, True) 'Bypasses CloseFLS
                mbSavedSetup = True
            End If
        End If

        ' Cleared before the Try, so a stop left over from an earlier run does not end this one;
        ' Paused is left alone because it selects resuming.
        mbStopped = False
        Try
            ' A paused experiment resumes: the flag is cleared and saved, while mnIteration and
            ' the optimizer state loaded by LoadExperiment are kept. Otherwise the optimizer
            ' starts from maoParameters and the count restarts at 0.
            If mbPaused Then
                mbPaused = False
                SaveExperiment(False)
            Else
                moOptimizer.Initialize(maoParameters, oStrategyMgr)
                mnIteration = 0
            End If

            RaiseEvent StatusBarUpdate(mnIteration, True)
            nOldPeriod = -1
            ' The starting period comes from the period properties, and its description labels CSV
            ' lines until a timeframe change replaces it.
            oPeriod = New CPeriod(mnPeriodicity, mnCompression, mnBasePeriodicity, mnBaseCompression, msPeriodParameters)
            msPeriodDescription = oPeriod.Description
            'Strategy Wizard will loop until COptimizerBase.SelectNewParameters returns false.
            Do
                If bOptimizeTimeframe Then
                    oOT.CloseAllCharts()
                    ' The profile is rebuilt only when the timeframe index differs from the
                    ' previous iteration's and lies inside maoPeriods. nOldPeriod starts at -1, so
                    ' the first valid index always triggers it; with indexes 0, 0, 1 the profile
                    ' is rebuilt on the first and third iterations only.
                    If maoParameters(maoParameters.Length - 1).bTimeframe AndAlso CInt(maoParameters(maoParameters.Length - 1).fValue) <> nOldPeriod AndAlso CInt(maoParameters(maoParameters.Length - 1).fValue) < maoPeriods.Length Then
                        'close profile, change the period settings and reopen it with new change periods.
                        oPeriod = maoPeriods(CInt(maoParameters(maoParameters.Length - 1).fValue))
                        'update internal property values
                        mnPeriodicity = oPeriod.Periodicity
                        mnCompression = oPeriod.Compression
                        mnBasePeriodicity = oPeriod.BasePeriodicity
                        mnBaseCompression = oPeriod.BaseCompression
                        msPeriodParameters = oPeriod.Parameters
                        msPeriodDescription = oPeriod.Description

                        ' The period goes into the original profile file, which the Finally block
                        ' later restores from its backup; the profile is then closed, its mode set
                        ' and reopened so the new period takes effect.
                        DoAddPC(oPeriod, sOrigProfileFN)
                        oOTSW.CloseProfile()
                        oIni = New CIni(sOrigProfileFN, "Ini")
                        ' Here the mode is "EOD" for a BasePeriodicity of 2 or more and "TEST"
                        ' otherwise, unlike the "RT" that CreateStrategy writes.
                        oIni.SaveData("Profile Description", "Mode:", CStr(IIf(CInt(oPeriod.BasePeriodicity) >= 2, "EOD", "TEST")))
                        oIni.Dispose()
                        oOTSW.OpenProfile(sProfileName, True, True) 'Bypasses CloseFLS
                        goOTProcessCallback.FLVisible = True
                    End If
                    ' Recorded on every iteration, even when the index was out of range, so an
                    ' unchanged value never reopens the profile.
                    nOldPeriod = CInt(maoParameters(maoParameters.Length - 1).fValue)
                End If

                ' A pause leaves the loop normally, so the Finally block runs without the
                ' completion message; a stop leaves through Exit Sub, which also runs the Finally
                ' block.
                If mbPaused Then Exit Do
                If mbStopped Then Exit Sub

                ' The analysis is numbered mnIteration + 1 and the counter advances only after it
                ' succeeds; a False result, including a stop or pause inside the analysis, ends
                ' Execute without counting it.
                If Not AnalyzeStrategy(oStrategyMgr, oOT, oOTSW, maoParameters, sProfileName, sStrategyPath, bStocks, sStrategy, tSettings, oEquityParams, mnIteration + 1) Then
                    Exit Sub
                Else
                    ' After this increment the loop condition checks both flags, asks the
                    ' optimizer for new values and compares the count with mdblPermutations; with
                    ' 45 permutations a fresh run performs at most 45 analyses.
                    mnIteration = mnIteration + 1
                End If
            Loop While Not mbStopped AndAlso Not mbPaused AndAlso moOptimizer.SelectNewParameters(maoParameters, oStrategyMgr, mnIteration, mdblPermutations) AndAlso mnIteration < mdblPermutations
        Finally
            ' Restore order: close the profile, put the backed-up profile file back and reopen it;
            ' then put the strategy file back and reload and reinitialize the strategy from it.
            If bOptimizeTimeframe Then
                oOTSW.CloseProfile()
                ' Only an existing backup is renamed back over the original.
                If File.Exists(sTempProfileFN) Then
                    RenameFile(sTempProfileFN, sOrigProfileFN, 3)
                End If
                oOTSW.OpenProfile(sProfileName, True, True)
            End If
            'Return the files to the original location as the original files may have been altered during the analysis.
            If File.Exists(sTempStrategyFN) Then
                RenameFile(sTempStrategyFN, sOrigStrategyFN, 3)
            End If
            ' Reloading from the restored .ots file makes the in-memory strategy match that file
            ' again after the optimizer changed its values.
            oStrategyMgr.Strategy(msStrategy).LoadSettings(sStrategiesPath & msStrategy & ".ots", sProfilesPath & sProfileName & ".otp", sStrategyPath, "")
            oStrategyMgr.InitStrategy(oStrategyMgr.Strategy(msStrategy), sStrategiesPath & msStrategy & ".ots")
            ' Reached on normal completion and also when an iteration failed without a flag set; a
            ' pause or stop suppresses both the event and the message.
            If Not mbStopped AndAlso Not mbPaused Then
                RaiseEvent StatusComplete()
                MsgBox("Strategy Wizard is done.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Run Complete")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the period settings of a profile file with one period: a visible row with Use = 1
    ''' and, for a calculated period, a hidden row with Use = 0 for its base period. A profile file
    ''' without a PeriodSettings table is left unchanged.
    ''' </summary>
    Private Sub DoAddPC(ByVal oPeriod As CPeriod, ByVal sProfilePath As String)
        Dim oConn As CADOConnection
        Dim sSQL As String

        oConn = New CADOConnection(CADOConnection.FormatDSNJET(sProfilePath))
        oConn.Open()
        If oConn.TableExists(PERIOD_TABLE) Then
            ' Every existing row is removed, so the profile ends up with only the rows inserted
            ' below.
            sSQL = "DELETE * FROM PeriodSettings"
            oConn.ExecuteNonQuery(sSQL)

            'Add the current period (The analysis and base periods) as the first line of the .OTP file.
            'This ensures that these periods are created when the profile is opened.
            With oPeriod
                sSQL = "INSERT INTO [PeriodSettings] ([Use], [Periodicity], [Compression], [Description], [Bars], [BasePeriodicity], [BaseCompression], [Parameters]) VALUES (1, " & _
                    CInt(.Periodicity) & _
                    ", " & CInt(.Compression) & _
                    ", '" & SQLFixup(.Description) & _
                    "', " & .MinRecs & _
                    ", " & CInt(.BasePeriodicity) & _
                    ", " & CInt(.BaseCompression) & _
                    ", '" & SQLFixup(.Parameters) & "')"
                oConn.ExecuteNonQuery(sSQL)

                If oPeriod.Calculated Then
                    'Also add the base period as an invisible period
                    oPeriod = New CPeriod(.BasePeriodicity, .BaseCompression)
                    ' The With target was fixed when the block started, so .BasePeriodicity,
                    ' .BaseCompression and .MinRecs still read the original period while
                    ' oPeriod.Description reads the new base-only CPeriod; this row's periodicity
                    ' and base periodicity are therefore equal, and its Parameters is empty.
                    sSQL = "INSERT INTO [PeriodSettings] ([Use], [Periodicity], [Compression], " & _
                        "[Description], [Bars], [BasePeriodicity], [BaseCompression], [Parameters]) " & _
                        "VALUES (0, " & CInt(.BasePeriodicity) & _
                        ", " & CInt(.BaseCompression) & _
                        ", '" & SQLFixup(oPeriod.Description) & _
                        "', " & .MinRecs & _
                        ", " & CInt(.BasePeriodicity) & _
                        ", " & CInt(.BaseCompression) & _
                        ", '')"
                    oConn.ExecuteNonQuery(sSQL)
                End If
            End With
        End If
        oConn.Close()
        oConn.Dispose()
        oConn = Nothing
    End Sub

    Private Sub DoDelete()
        'Obsolete
    End Sub

    ''' <summary>
    ''' Inserts oParam at nIndex by growing the array one slot and shifting later entries right; for
    ''' example, [A, B, T] with nIndex 2 becomes [A, B, X, T]. An nIndex equal to the old length
    ''' appends, because the shift loop then has no iterations.
    ''' </summary>
    Public Sub InsertParam(ByVal nIndex As Integer, ByVal oParam As CParam)
        Dim sProcName As String = "InsertParam"
        Dim nCount As Integer
        Dim sError As String = String.Empty

        Try
            ReDim Preserve maoParameters(maoParameters.Length)
            For nCount = maoParameters.Length - 1 To nIndex + 1 Step -1
                maoParameters(nCount) = maoParameters(nCount - 1)
            Next
            maoParameters(nIndex) = oParam

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a parameter while keeping a timeframe parameter last. A timeframe parameter is first
    ''' given the range 0 to the last period index in steps of 1, so with three periods it takes the
    ''' values 0, 1 and 2; with no periods the range is 0 to 0.
    ''' </summary>
    Public Sub AddParam(ByVal oParam As CParam)
        Dim sProcName As String = "AddParam"
        Dim sError As String = String.Empty

        Try
            If oParam.bTimeframe Then
                oParam.fMin = 0
                If maoPeriods IsNot Nothing Then oParam.fMax = maoPeriods.Length - 1 Else oParam.fMax = 0
                oParam.fIncrement = 1
            End If
            ' When the last entry is already a timeframe, the new parameter goes just before it
            ' and becomes second to last.
            If maoParameters.Length > 0 AndAlso maoParameters(maoParameters.Length - 1).bTimeframe Then
                'Always add timeframe as last parameter
                InsertParam(maoParameters.Length - 1, oParam)
            Else
                ReDim Preserve maoParameters(maoParameters.Length)
                maoParameters(maoParameters.Length - 1) = oParam
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the entry at nIndex by shifting later entries left and shrinking the array by one;
    ''' for example, [A, B, C] with nIndex 1 becomes [A, C], and deleting from a one-element array
    ''' leaves an empty array.
    ''' </summary>
    Public Sub Delete(ByVal nIndex As Integer)
        Dim sProcName As String = "Delete"
        Dim nCount As Integer
        Dim sError As String = String.Empty

        Try
            For nCount = nIndex + 1 To maoParameters.Length - 1
                maoParameters(nCount - 1) = maoParameters(nCount)
            Next
            ReDim Preserve maoParameters(maoParameters.Length - 1 - 1)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Indexed default property over maoParameters; the getter logs errors that pass the filter,
    ''' while the setter has no handler.
    ''' </summary>
    Default Public Property Parameter(ByVal nIndex As Integer) As CParam
        Get
            Dim sProcName As String = "Get_Parameter"
            Dim sError As String = String.Empty

            Try
                Parameter = maoParameters(nIndex)

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As CParam)
            maoParameters(nIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of parameters, the same bound the loops over maoParameters use.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Dim sProcName As String = "ReadOnly Property Count"
            Dim sError As String = String.Empty

            Try
                Count = maoParameters.Length

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Name of the strategy being optimized; Execute, CreateStrategy and the statistics code use it
    ''' as the strategy key and as the .ots file name.
    ''' </summary>
    Public Property Strategy() As String
        Get
            Dim sProcName As String = "ReadOnly Property Strategy"
            Dim sError As String = String.Empty

            Try
                Strategy = msStrategy

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As String)
            msStrategy = Value
        End Set
    End Property

    ''' <summary>
    ''' Name of the portfolio simulation method; an empty string makes CalculateStatistics use order
    ''' statistics instead. Its Length is read in several places, so it has to be set, at least to
    ''' an empty string, before Execute.
    ''' </summary>
    Public Property SimulationMethod() As String
        Get
            Dim sProcName As String = "ReadOnly Property SimulationMethod"
            Dim sError As String = String.Empty

            Try
                SimulationMethod = msSimulationMethod

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As String)
            msSimulationMethod = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting it True during Execute makes the loop end after the current step; LoadExperiment and
    ''' SaveExperiment carry it across sessions so that Execute resumes rather than restarts.
    ''' </summary>
    Public Property Paused() As Boolean
        Get
            Dim sProcName As String = "ReadOnly Property Paused"
            Dim sError As String = String.Empty

            Try
                Paused = mbPaused

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbPaused = Value
        End Set
    End Property

    ''' <summary>
    ''' Execute clears it at the start of each run; setting it True ends the run without the
    ''' completion event.
    ''' </summary>
    Public Property Stopped() As Boolean
        Get
            Dim sProcName As String = "ReadOnly Property Stopped"
            Dim sError As String = String.Empty

            Try
                Stopped = mbStopped

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbStopped = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before LoadExperiment, SaveExperiment or Execute, which call its settings,
    ''' initialization, selection and fitness methods.
    ''' </summary>
    Public Property Optimizer() As COptimizerBase
        Get
            Dim sProcName As String = "ReadOnly Property Optimizer"
            Dim sError As String = String.Empty

            Try
                Optimizer = moOptimizer

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As COptimizerBase)
            moOptimizer = Value
        End Set
    End Property

    ''' <summary>
    ''' Destination of the header and per-iteration lines; LogStatisticsHeader empties it first
    ''' unless AppendToFile is True.
    ''' </summary>
    Public Property CSVOutputPath() As String
        Get
            Dim sProcName As String = "ReadOnly Property CSVOutputPath"
            Dim sError As String = String.Empty

            Try
                CSVOutputPath = msCSVOutputPath

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As String)
            msCSVOutputPath = Value
        End Set
    End Property

    Public Property AutomaticFile() As Boolean
        Get
            Dim sProcName As String = "ReadOnly Property AutomaticFile"
            Dim sError As String = String.Empty

            Try
                AutomaticFile = mbAutomaticFile

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbAutomaticFile = Value
        End Set
    End Property

    Public Property AppendToFile() As Boolean
        Get
            Dim sProcName As String = "ReadOnly Property AppendToFile"
            Dim sError As String = String.Empty

            Try
                AppendToFile = mbAppendToFile

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbAppendToFile = Value
        End Set
    End Property

    ''' <summary>
    ''' These period properties give Execute its starting period and are overwritten by each
    ''' timeframe change, so after a timeframe run they return the last period analyzed.
    ''' </summary>
    Public Property Periodicity() As DrasaDex.enuPeriodicity
        Get
            Dim sProcName As String = "ReadOnly Property Periodicity"
            Dim sError As String = String.Empty

            Try
                Periodicity = mnPeriodicity

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As DrasaDex.enuPeriodicity)
            mnPeriodicity = Value
        End Set
    End Property

    Public Property Compression() As Short
        Get
            Dim sProcName As String = "ReadOnly Property Compression"
            Dim sError As String = String.Empty

            Try
                Compression = mnCompression

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As Short)
            mnCompression = Value
        End Set
    End Property

    Public Property BasePeriodicity() As DrasaDex.enuPeriodicity
        Get
            Dim sProcName As String = "ReadOnly Property BasePeriodicity"
            Dim sError As String = String.Empty

            Try
                BasePeriodicity = mnBasePeriodicity

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As DrasaDex.enuPeriodicity)
            mnBasePeriodicity = Value
        End Set
    End Property

    Public Property BaseCompression() As Short
        Get
            Dim sProcName As String = "ReadOnly Property BaseCompression"
            Dim sError As String = String.Empty

            Try
                BaseCompression = mnBaseCompression

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As Short)
            mnBaseCompression = Value
        End Set
    End Property

    Public Property PeriodParameters() As String
        Get
            Dim sProcName As String = "ReadOnly Property PeriodParameters"
            Dim sError As String = String.Empty

            Try
                PeriodParameters = msPeriodParameters

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As String)
            msPeriodParameters = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by Execute from the starting period and from each selected timeframe.
    ''' </summary>
    Public ReadOnly Property PeriodDescription() As String
        Get
            Dim sProcName As String = "ReadOnly Property PeriodDescription"
            Dim sError As String = String.Empty

            Try
                PeriodDescription = msPeriodDescription

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Normally filled by CalculateStrategyPermutations; the setter lets a caller impose its own
    ''' bound on the number of iterations.
    ''' </summary>
    Public Property Permutations() As Double
        Get
            Dim sProcName As String = "ReadOnly Property Permutations"
            Dim sError As String = String.Empty

            Try
                Permutations = mdblPermutations

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal Value As Double)
            mdblPermutations = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs one analysis of the current parameter values and records it: oOT.RunToDo processes the
    ''' profile, statistics are computed and logged, the events fire, and the strategy's results are
    ''' deleted. Returns True only when all of that completed; a stop or pause after RunToDo, or
    ''' failed statistics, returns the default False.
    ''' </summary>
    Private Function AnalyzeStrategy(ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, ByVal oOT As DrasaDex.IOTWalkForward, ByVal oOTSW As DrasaDex.IOTSignalWatch, ByVal aoParameters() As CParam, ByVal sProfileName As String, ByVal sResultsPath As String, ByVal bStocks As Boolean, ByVal sStrategy As String, ByVal tSettings As DrasaDex.TypeAnalyzeSettings, ByVal oEquityParameters As DrasaDex.CEquityParameters, ByVal nIteration As Integer) As Boolean
        Dim oStatistics As CStatistics

        oOT.RunToDo(False, False, False, False, False, False, True, True, True, False, False, False, True)
        ' This check lets a stop or pause requested while RunToDo ran skip the statistics and
        ' logging for this iteration.
        If mbStopped Or mbPaused Then Exit Function
        If Not CalculateStatistics(oOT, oOTSW, sProfileName, bStocks, mnPeriodicity, mnCompression, mnBasePeriodicity, mnBaseCompression, "", msCSVOutputPath, tSettings, oEquityParameters, aoParameters, nIteration, oStatistics) Then Exit Function
        LogStatistics(msCSVOutputPath, aoParameters, oStatistics, msSimulationMethod.Length > 0, msPeriodDescription, nIteration)

        ' Progress carries the same statistics object the optimizer has just scored.
        RaiseEvent Progress(oStatistics, nIteration)
        RaiseEvent StatusBarUpdate(nIteration, False)
        ' This iteration's results are removed only after they have been logged and passed on.
        oStrategyMgr.DeleteStrategyResults(sResultsPath, sStrategy)

        ' A full collection and finalizer pass runs after every iteration, and the managed memory
        ' in use is logged in megabytes of 1,000,000 bytes; for example, 52,400,000 bytes shows as
        ' 52.4MB.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

        Log(".NET allocated memory: " & (System.GC.GetTotalMemory(False) / 1000000).ToString("0.0") & "MB")

        Return True
    End Function

    ''' <summary>
    ''' Fills a new CStatistics for the current iteration, from a portfolio simulation when
    ''' SimulationMethod is set or from the strategy's orders otherwise, then adds deviation and
    ''' profit-factor figures and passes the result to the optimizer as fitness. The period fields
    ''' copied into the equity parameters are the instance's current ones rather than the period
    ''' arguments, though AnalyzeStrategy passes those same fields.
    ''' </summary>
    Private Function CalculateStatistics(ByVal oOT As DrasaDex.IOTWalkForward, ByVal oOTSW As DrasaDex.IOTSignalWatch, ByVal sProfileName As String, ByVal bStocks As Boolean, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal nBasePeriodicity As DrasaDex.enuPeriodicity, ByVal nBaseCompression As Short, ByVal sParameters As String, ByVal sOutputPath As String, ByVal tSettings As DrasaDex.TypeAnalyzeSettings, ByVal oEquityParameters As DrasaDex.CEquityParameters, ByVal aoParam As CParam(), ByVal nIteration As Integer, ByRef oStatistics As CStatistics) As Boolean
        Dim bOK As Boolean

        oStatistics = New CStatistics

        oStatistics.mtSettings = tSettings
        oEquityParameters.sStrategy = msStrategy
        oEquityParameters.nPeriodicity = mnPeriodicity
        oEquityParameters.nCompression = mnCompression
        oEquityParameters.nBasePeriodicity = mnBasePeriodicity
        oEquityParameters.nBaseCompression = mnBaseCompression

        oStatistics.moEquityParameters = oEquityParameters

        If msSimulationMethod.Length > 0 Then
            ' The back test runs first, and a stop or pause during it skips the forward test. If
            ' either simulation cannot find the method, the message is shown and False is
            ' returned, which ends Execute.
            bOK = GetSimulationStats(oStatistics, True, oOT, oOTSW, msSimulationMethod)
            If mbStopped Or mbPaused Then Return False
            bOK = bOK And GetSimulationStats(oStatistics, False, oOT, oOTSW, msSimulationMethod)
            If Not bOK Then
                MsgBox(TL("Selected Portfolio Simulation method is not enabled! Please enable the method you want to run."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Invalid portfolio simulation")
                Return False
            End If
        Else
            Dim oOrders As OTReportingEngine2016.COrders

            oOrders = New OTReportingEngine2016.COrders(goDBResults)
            oOrders.Initialize(msStrategy, tSettings, String.Empty)

            ' Orders are loaded for the current periodicity and compression and summarized twice,
            ' once for the back test and once for the forward test.
            oOrders.LoadOrders(nPeriodicity, nCompression)

            oStatistics.moBTEquityStatistics = GetPerformanceStats(oOrders, True)
            oStatistics.moFTEquityStatistics = GetPerformanceStats(oOrders, False)
            oOrders.Dispose()
            bOK = True
        End If

        ' Reached only with bOK True, so the optimizer receives fitness only for complete
        ' statistics.
        CalculateCustomStats(oStatistics)
        moOptimizer.SetFitness(aoParam, nIteration, oStatistics)

        Return bOK
    End Function

    ''' <summary>
    ''' Derives FT/BT deviation ratios as (FT − BT) / |BT|, each skipped while its BT value is 0 so
    ''' the field keeps its default. For example, BT ROI 0.20 and FT ROI 0.15 give (0.15 − 0.20) /
    ''' 0.20 = −0.25, logged as −25.0%; dividing by the absolute value keeps the sign meaning "FT
    ''' higher" even for a negative BT value.
    ''' </summary>
    Private Sub CalculateCustomStats(ByVal oStatistics As CStatistics)
        With oStatistics
            If .moBTEquityStatistics.fReturnDrawDownRatio <> 0 Then
                oStatistics.mfDeviationROIWDD = (.moFTEquityStatistics.fReturnDrawDownRatio - .moBTEquityStatistics.fReturnDrawDownRatio) / Math.Abs(.moBTEquityStatistics.fReturnDrawDownRatio)
            End If
            If .moBTEquityStatistics.fROI <> 0 Then oStatistics.mfDeviationROI = (.moFTEquityStatistics.fROI - .moBTEquityStatistics.fROI) / Math.Abs(.moBTEquityStatistics.fROI)
            If .moBTEquityStatistics.fAvgGainPercent <> 0 Then oStatistics.mfDeviationPPT = (.moFTEquityStatistics.fAvgGainPercent - .moBTEquityStatistics.fAvgGainPercent) / Math.Abs(.moBTEquityStatistics.fAvgGainPercent)
            If .moBTEquityStatistics.dblHR <> 0 Then oStatistics.mfDeviationHR = CSng((.moFTEquityStatistics.dblHR - .moBTEquityStatistics.dblHR) / Math.Abs(.moBTEquityStatistics.dblHR))
            If .moBTEquityStatistics.dblAvgWinDollar <> 0 Then oStatistics.mfDeviationAvgWin = CSng((.moFTEquityStatistics.dblAvgWinDollar - .moBTEquityStatistics.dblAvgWinDollar) / Math.Abs(.moBTEquityStatistics.dblAvgWinDollar))
            ' The win/loss deviation needs both average losses non-zero as well as the BT average
            ' win, because both ratios divide by a loss and the result divides by the BT ratio.
            If .moFTEquityStatistics.dblAveLossDollar <> 0 AndAlso .moBTEquityStatistics.dblAveLossDollar <> 0 AndAlso .moBTEquityStatistics.dblAvgWinDollar <> 0 Then oStatistics.mfDeviationAvgWinAvgLoss = CSng(((.moFTEquityStatistics.dblAvgWinDollar / .moFTEquityStatistics.dblAveLossDollar) - (.moBTEquityStatistics.dblAvgWinDollar / .moBTEquityStatistics.dblAveLossDollar)) / Math.Abs(.moBTEquityStatistics.dblAvgWinDollar / .moBTEquityStatistics.dblAveLossDollar))
            If msSimulationMethod.Length = 0 Then
                ' Without a simulation, profit factor is |HR × avg win / ((1 − HR) × avg loss)|;
                ' for example, HR 0.6, avg win 100 and avg loss −50 give |60 / −20| = 3. With HR 1
                ' the denominator is 0, and Double division gives infinity or NaN rather than an
                ' error. With a simulation, the simulation's own value is kept.
                .moBTEquityStatistics.fProfitFactor = CSng(Math.Abs(.moBTEquityStatistics.dblHR * .moBTEquityStatistics.dblAvgWinDollar / ((1 - .moBTEquityStatistics.dblHR) * .moBTEquityStatistics.dblAveLossDollar)))
                .moFTEquityStatistics.fProfitFactor = CSng(Math.Abs(.moFTEquityStatistics.dblHR * .moFTEquityStatistics.dblAvgWinDollar / ((1 - .moFTEquityStatistics.dblHR) * .moFTEquityStatistics.dblAveLossDollar)))
            End If
            ' A zero BT profit factor sets the deviation to positive infinity instead of leaving
            ' the default, unlike the other ratios.
            If .moBTEquityStatistics.fProfitFactor <> 0 Then
                oStatistics.mfDeviationProfitFactor = CSng((.moFTEquityStatistics.fProfitFactor - .moBTEquityStatistics.fProfitFactor) / Math.Abs(.moBTEquityStatistics.fProfitFactor))
            Else
                oStatistics.mfDeviationProfitFactor = Single.PositiveInfinity
            End If
        End With
    End Sub

    ''' <summary>
    ''' Upgrades parameter names in a results file that has no SettingsVersion entry. For each of
    ''' the NumParam parameters it checks the "Param n Name" key and the "cmb3DParam" and "cmbParam"
    ''' keys numbered n + 1, and rewrites names that contain both "TradePlans" and "\Order\".
    ''' Writing SettingsVersion at the end makes the upgrade run once per file.
    ''' </summary>
    Private Sub CheckSettingsVersion(ByVal oIni As CIni)
        Dim sCurrentVersion As String
        Dim nNumParams, nCount As Integer
        Dim sCurrentParam As String

        sCurrentVersion = oIni.LoadData("Strategy Wizard", "SettingsVersion", "")
        If sCurrentVersion.Length = 0 Then
            nNumParams = oIni.LoadData("Strategy Wizard", "NumParam", 0)
            For nCount = 0 To nNumParams - 1
                sCurrentParam = oIni.LoadData("Strategy Wizard", "Param " & nCount & " Name", "")
                ' Matching and replacing ignore case; for example,
                ' "...TradePlans\...\Order\StopQuantity" becomes "...\Order 1\StopLevel", and
                ' TrailQuantity also maps to StopLevel.
                If InStr(sCurrentParam, "TradePlans", vbTextCompare) > 0 AndAlso InStr(sCurrentParam, "\Order\", vbTextCompare) > 0 Then
                    sCurrentParam = Replace(sCurrentParam, "\Order\", "\Order 1\", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\StopQuantity", "\StopLevel", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\LimitQuantity", "\LimitLevel", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\TrailQuantity", "\StopLevel", 1, -1, vbTextCompare)
                    oIni.SaveData("Strategy Wizard", "Param " & nCount & " Name", sCurrentParam)
                End If
                ' Because + binds tighter than &, the key for nCount 0 is "cmb3DParam1", one-based
                ' unlike the "Param 0 Name" key.
                sCurrentParam = oIni.LoadData("Strategy Wizard", "cmb3DParam" & nCount + 1, "")
                If InStr(sCurrentParam, "TradePlans", vbTextCompare) > 0 AndAlso InStr(sCurrentParam, "\Order\", vbTextCompare) > 0 Then
                    sCurrentParam = Replace(sCurrentParam, "\Order\", "\Order 1\", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\StopQuantity", "\StopLevel", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\LimitQuantity", "\LimitLevel", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\TrailQuantity", "\StopLevel", 1, -1, vbTextCompare)
                    oIni.SaveData("Strategy Wizard", "cmb3DParam" & nCount + 1, sCurrentParam)
                End If
                sCurrentParam = oIni.LoadData("Strategy Wizard", "cmbParam" & nCount + 1, "")
                If InStr(sCurrentParam, "TradePlans", vbTextCompare) > 0 AndAlso InStr(sCurrentParam, "\Order\", vbTextCompare) > 0 Then
                    sCurrentParam = Replace(sCurrentParam, "\Order\", "\Order 1\", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\StopQuantity", "\StopLevel", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\LimitQuantity", "\LimitLevel", 1, -1, vbTextCompare)
                    sCurrentParam = Replace(sCurrentParam, "\TrailQuantity", "\StopLevel", 1, -1, vbTextCompare)
                    oIni.SaveData("Strategy Wizard", "cmbParam" & nCount + 1, sCurrentParam)
                End If
            Next
            oIni.SaveData("Strategy Wizard", "SettingsVersion", "2010 PR3K")
        End If
    End Sub

    ''' <summary>
    ''' Appends one line and closes the file on every call, creating the file if it does not exist;
    ''' FileShare.ReadWrite lets other readers and writers keep the file open meanwhile. Failures
    ''' that pass the filter are logged, so the caller is not interrupted.
    ''' </summary>
    Public Shared Sub WriteLine(ByVal sPath As String, ByVal sLine As String)
        Dim sProcName As String = "WriteLine"
        Dim oWriter As StreamWriter
        Dim sError As String = String.Empty

        Try
            oWriter = New StreamWriter(New FileStream(sPath, FileMode.Append, FileAccess.Write, FileShare.ReadWrite))
            oWriter.WriteLine(sLine)
            oWriter.Close()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a CSV log: it empties the file unless appending, writes a title line, then writes a
    ''' header row whose columns match what LogStatistics writes for each iteration, ending with the
    ''' parameter names joined by "; ".
    ''' </summary>
    Public Shared Sub LogStatisticsHeader(ByVal sPath As String, ByVal bAppendToFile As Boolean, ByVal sStrategy As String, ByVal bPortSim As Boolean, ByVal aoParam As CParam())
        Dim sProcName As String = "LogStatisticsHeader"
        Dim sBuffer As String
        Dim nCount As Integer
        Dim nParam As Integer
        Dim oWriter As StreamWriter
        Dim sError As String = String.Empty

        Try
            If Not bAppendToFile Then
                ' FileMode.Create empties an existing file, so a non-appending run starts a fresh
                ' log.
                oWriter = New StreamWriter(New FileStream(sPath, FileMode.Create, FileAccess.Write, FileShare.ReadWrite))
                oWriter.Close()
            End If

            ' An empty strategy name gets the 'All Strategies' wording after "Optimizing ".
            If sStrategy.Length = 0 Then
                sBuffer = String.Format("Optimizing {0}; Logging statistics for 'All Strategies'", sStrategy)
            Else
                sBuffer = String.Format("Optimizing {0}", sStrategy)
            End If
            WriteLine(sPath, sBuffer)

            'Build buffer
            Dim ROI_APR As String = CStr(IIf(bPortSim, "ROI", "APR"))
            ' The return column is labelled ROI for portfolio simulations and APR for order
            ' statistics, in the BT, FT and deviation groups alike.
            sBuffer = "Iteration, "
            sBuffer &= "BT NT, BT HR, BT PPT, BT Prof %, BT " & ROI_APR & ", BT WDD, BT ROI / WDD, BT Avg Win, BT Avg Loss, BT Avg Win / Avg Loss, BT St Dev, "
            ' These optional columns use the same authorization check as GetResultDescription and
            ' LogStatistics, so the header and data rows keep the same column count.
            If goSecurity.AuthorizedStrategyWizard3() Then sBuffer &= "BT Profit Factor, "
            sBuffer &= "FT NT, FT HR, FT PPT, FT Prof %, FT " & ROI_APR & ", FT WDD, FT ROI / WDD, FT Avg Win, FT Avg Loss, FT Avg Win / Avg Loss, FT St Dev, "
            If goSecurity.AuthorizedStrategyWizard3() Then sBuffer &= "FT Profit Factor,"
            sBuffer &= "FT/BT Deviation ROI/WDD, FT/BT Deviation " & ROI_APR & ", FT/BT Deviation PPT, FT/BT Deviation HR, FT/BT Deviation Avg Win, FT/BT Deviation Avg Win/Avg Loss, "
            If goSecurity.AuthorizedStrategyWizard3() Then sBuffer &= "FT/BT Deviation Profit Factor, "

            ' Each name is built from the parameter's asParam parts, with a dot placed before the
            ' middle parts only, so parts S, A, B, C produce "S.A.BC".
            For nCount = 0 To aoParam.Length - 1
                If nCount > 0 Then sBuffer &= "; "
                For nParam = 0 To aoParam(nCount).asParam.Length - 1
                    'For each parameter, the first and last parts are not custom params; the middle ones are joined with a dot.
                    sBuffer &= TIIf(nParam > 0 AndAlso nParam < aoParam(nCount).asParam.Length - 1, ".", "") & aoParam(nCount).asParam(nParam)
                Next
            Next

            WriteLine(sPath, sBuffer)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one CSV line for an iteration: the number, BT results, FT results, deviations as
    ''' percentages, then the parameter values separated by "; ". A timeframe parameter is written
    ''' as sPeriodDescription rather than as its index.
    ''' </summary>
    Public Shared Function LogStatistics(ByVal sOutputPath As String, ByVal aoParameters() As CParam, ByVal oStatistics As CStatistics, ByVal bPortSim As Boolean, ByVal sPeriodDescription As String, ByVal nIteration As Integer) As Boolean
        Dim sProcName As String = "LogStatistics"
        Dim nParam As Integer
        Dim sBuffer, sResultsBT, sDeviation, sResultsFT, sParams As String
        Dim sError As String = String.Empty

        Try
            For nParam = 0 To aoParameters.Length - 1
                If nParam > 0 Then sParams = sParams & "; "
                If aoParameters(nParam).bTimeframe Then
                    sParams &= sPeriodDescription
                Else
                    ' Boolean parameters are written as True or False, depending on whether the
                    ' value is non-zero.
                    If aoParameters(nParam).nType = enuFieldType.enuFieldTypeBoolean Then
                        ' For example, a value of 0 gives "False" and 0.5 gives "True".
                        sParams &= CStr(aoParameters(nParam).fValue <> 0)
                    Else
                        sParams &= CStr(aoParameters(nParam).fValue)
                    End If
                End If
            Next

            ' GetResultDescription fills both result strings with the same column layout the
            ' header uses.
            GetResultDescription(oStatistics.moBTEquityStatistics, bPortSim, sResultsBT)
            GetResultDescription(oStatistics.moFTEquityStatistics, bPortSim, sResultsFT)

            ' Deviations are formatted as percentages with one decimal; for example, −0.25 gives
            ' "-25.0%".
            sDeviation &= Format(oStatistics.mfDeviationROIWDD, "0.0%") & ", "
            sDeviation &= Format(oStatistics.mfDeviationROI, "0.0%") & ", "
            sDeviation &= Format(oStatistics.mfDeviationPPT, "0.0%") & ", "
            sDeviation &= Format(oStatistics.mfDeviationHR, "0.0%") & ", "
            sDeviation &= Format(oStatistics.mfDeviationAvgWin, "0.0%") & ", "
            sDeviation &= Format(oStatistics.mfDeviationAvgWinAvgLoss, "0.0%") & ", "
            If goSecurity.AuthorizedStrategyWizard3() Then sDeviation &= Format(oStatistics.mfDeviationProfitFactor, "0.0%") & ", "

            WriteLine(sOutputPath, nIteration & ",    " & sResultsBT & ",    " & sResultsFT & ",    " & sDeviation & "    " & sParams)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds back-test or forward-test statistics from loaded orders for enuTradeTypes.enuBoth.
    ''' The percentage queries are divided by 100 so they are held as fractions (a hit rate of 55
    ''' becomes 0.55), and GetResultDescription multiplies them back by 100; net profit and the
    ''' dollar averages are kept as returned.
    ''' </summary>
    Public Shared Function GetPerformanceStats(ByVal oOrders As OTReportingEngine2016.COrders, ByVal bBackTest As Boolean) As CEquityStatistics
        Dim sProcName As String = "GetPerformanceStats"
        Dim oStatistics As CEquityStatistics
        Dim tSelType As enuTradeTypes
        Dim sError As String = String.Empty

        Try
            oStatistics = New DrasaDex.CEquityStatistics

            tSelType = enuTradeTypes.enuBoth

            oStatistics.dblHR = oOrders.AverageHitRate("", bBackTest, tSelType) / 100.0F
            oStatistics.fROI = CSng(oOrders.AverageAPR("", bBackTest, tSelType)) / 100
            ' The worst drawdown goes into the max drawdown field, which GetResultDescription
            ' prints only for portfolio runs.
            oStatistics.fMaxDrawDownPercent = CSng(oOrders.WorstWDD("", bBackTest, tSelType)) / 100
            oStatistics.fAvgGainPercent = CSng(oOrders.AverageNetProfitPct("", bBackTest, tSelType)) / 100
            oStatistics.dblNetProfit = oOrders.AverageNetProfitPctSymbol("", bBackTest, tSelType)
            oStatistics.fAvgDaysInTrade = CSng(oOrders.AverageTradeLength("", bBackTest, tSelType))
            oStatistics.dblAvgWinDollar = oOrders.AverageProfitNotLoss("", bBackTest, tSelType)
            oStatistics.dblAveLossDollar = oOrders.AverageLoss("", bBackTest, tSelType)
            oStatistics.nNumberOfTrades = CInt(oOrders.NumberofTrades("", bBackTest, tSelType))
            ' The win ratio is profitable trades over all trades and stays 0 when there are none,
            ' so no division by zero occurs.
            If oStatistics.nNumberOfTrades > 0 Then oStatistics.fWinLossRatio = CSng(1.0F * oOrders.ProfitableTrades("", bBackTest, tSelType) / oStatistics.nNumberOfTrades)
            oStatistics.fGainStandardDeviation = CSng(oOrders.StandardDeviation("", bBackTest, tSelType))
            Return oStatistics

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    ''' <summary>
    ''' Runs the portfolio simulation for one test period and picks the named method's figures. It
    ''' stores the period, the symbol-list source and oOTSW.FLList in the equity parameters, saves
    ''' them to the profile's INI and loads them back into a CEquity, then runs oOT.RunToDo and
    ''' reads all simulation results. Returns True after setting the BT or FT statistics when a
    ''' method's name matches sSimulationMethod ignoring case, and False when none matches.
    ''' </summary>
    Public Shared Function GetSimulationStats(ByVal oStatistics As CStatistics, ByVal bBackTest As Boolean, ByVal oOT As DrasaDex.IOTWalkForward, ByVal oOTSW As DrasaDex.IOTSignalWatch, ByVal sSimulationMethod As String) As Boolean
        Dim sProcName As String = "GetSimulationStats"
        Dim nCount, nIndex As Integer
        Dim oIni As CIni
        Dim oEquity As OTReportingEngine2016.CEquity
        Dim aoPlots() As DrasaDex.CEquityRunDetails
        Dim aoData() As DrasaDex.CEquityStatistics
        Dim dtParams As System.Data.DataTable
        Dim sError As String = String.Empty

        Try
            oIni = New CIni(oOT.ProfileDBPath, "INI")
            If bBackTest Then
                oStatistics.moEquityParameters.nTestPeriod = DrasaDex.enuSimulationPeriod.enuBackTest
            Else
                oStatistics.moEquityParameters.nTestPeriod = DrasaDex.enuSimulationPeriod.enuForwardTest
            End If
            oStatistics.moEquityParameters.nTradeSource = DrasaDex.enuSymbolSource.enuSymbolList
            oStatistics.moEquityParameters.sList = oOTSW.FLList
            oEquity = New OTReportingEngine2016.CEquity(goDBResults)
            ' The updated parameters are saved to the profile's EquityParameters section and
            ' loaded back before RunToDo, once for the back test and once for the forward test.
            oEquity.SaveEquityParameters(oIni, "EquityParameters", oStatistics.moEquityParameters, dtParams)
            oEquity.LoadEquityParameters(oIni, "EquityParameters", dtParams)
            oIni.Dispose()
            oOT.RunToDo(False, False, False, False, False, False, False, False, False, False, False, True, True)
            ' aoData is read by the same index as oEquity.SimulationMethods, so the two are
            ' treated as parallel lists.
            nCount = oEquity.LoadEquityResults(goDBResults, oEquity.SimulationMethods, aoPlots, aoData)

            If aoData IsNot Nothing AndAlso aoData.Length > 0 Then
                For nIndex = 0 To aoData.Length - 1
                    If StrComp(oEquity.SimulationMethods(nIndex).Name, sSimulationMethod, vbTextCompare) = 0 Then
                        If bBackTest Then
                            oStatistics.moBTEquityStatistics = aoData(nIndex)
                        Else
                            oStatistics.moFTEquityStatistics = aoData(nIndex)
                        End If
                        Return True
                    End If
                Next
            End If
            Return False

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    ''' <summary>
    ''' Formats one statistics object as comma-separated figures matching the header columns. Rates
    ''' and returns are multiplied by 100 and shown with two decimals, so a hit rate of 0.55 becomes
    ''' "55.00". Portfolio runs fill drawdown and return/drawdown and leave net profit at 0; order
    ''' runs fill net profit and leave the other two at 0. The profit factor is appended only when
    ''' authorized.
    ''' </summary>
    Public Shared Sub GetResultDescription(ByVal oEquityStats As DrasaDex.CEquityStatistics, ByVal bPortSim As Boolean, ByRef sResults As String)
        Dim sProcName As String = "GetResultDescription"
        Dim nNumberOfTrades As Integer
        Dim nPercentAvgGainPerTrade, nAvgWinDollar, nAveLossDollar, nWinLossRatio, nStdDeviation As Single
        Dim nHitRate, nROI, nNetProfit, nDrawDownPercent, nReturnDrawDownRatio, nAdjustedWinLossRatio, nProfitFactor As Single
        Dim sError As String = String.Empty

        Try
            nNumberOfTrades = oEquityStats.nNumberOfTrades
            nPercentAvgGainPerTrade = oEquityStats.fAvgGainPercent
            nHitRate = CSng(oEquityStats.dblHR)
            nROI = oEquityStats.fROI
            If bPortSim Then
                nDrawDownPercent = oEquityStats.fMaxDrawDownPercent
                nReturnDrawDownRatio = oEquityStats.fReturnDrawDownRatio
            Else
                nNetProfit = CSng(oEquityStats.dblNetProfit)
            End If
            nAvgWinDollar = CSng(oEquityStats.dblAvgWinDollar)
            nAveLossDollar = CSng(oEquityStats.dblAveLossDollar)
            ' The adjusted ratio is |avg win / avg loss|; for example, 100 and −50 give 2.00, and
            ' it stays 0 when the average loss is 0.
            If oEquityStats.dblAveLossDollar <> 0 Then nAdjustedWinLossRatio = Math.Abs(CSng(oEquityStats.dblAvgWinDollar / oEquityStats.dblAveLossDollar))
            nStdDeviation = CSng(oEquityStats.fGainStandardDeviation)
            nProfitFactor = oEquityStats.fProfitFactor

            ' Average win and loss get a "$" prefix for portfolio runs and a "%" suffix otherwise;
            ' the eleven formatted values follow the template in placeholder order, %1 to %11.
            sResults = TL("%1, %2%, %3%, %4%, %5%, %6%, %7, " & _
                CStr(IIf(bPortSim, "$%8", "%8%")) & ", " & _
                CStr(IIf(bPortSim, "$%9", "%9%")) & ", " & _
                "%10, %11", Format(nNumberOfTrades, "0"), Format(nHitRate * 100, "0.00"), _
                                    Format(nPercentAvgGainPerTrade * 100, "0.00"), Format(nNetProfit, "0.00"), Format(nROI * 100, "0.00"), _
                                    Format(nDrawDownPercent * 100, "0.00"), Format(nReturnDrawDownRatio, "0.00"), _
                                    Format(nAvgWinDollar, "0.00"), Format(nAveLossDollar, "0.00"), _
                                    Format(nAdjustedWinLossRatio, "0.00"), Format(nStdDeviation, "0.00"))
            If goSecurity.AuthorizedStrategyWizard3() Then
                sResults &= TL(", " & Format(nProfitFactor, "0.00"))
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

End Class
