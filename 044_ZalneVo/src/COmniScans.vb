' Exposes the scan-list engine to COM callers as one facade over shared global objects. Initialize
' sets the data globals, decides the installed and entitled flags, imports fundamentals history
' and pending scan files, and only then marks the instance initialized; Terminate undoes that.
' Most other members forward to goSymbolListManager, goDBCD, goFundamentalScans or
' goOneHistoryFile and return an empty or default value when those are missing. Batch runs
' (UpdateLists, RunScanDynamically) drive a shared status form whose progress and cancel callbacks
' are the private handlers near the end, so only one run's form is tracked at a time. Fundamentals
' lookups go through a per-instance cache invalidated by the database's fundamentals-history
' stamp, and most public members share one native-exception filter that logs and then lets the
' member yield its type's default.
Option Strict On
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVBA2016
Imports System.Collections.Specialized
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


''' <summary>
''' ComClassAttribute takes the class, interface and event identifiers in that order; COM clients
''' bind to these values, so changing any of them breaks clients that were registered against the
''' old ones.
''' </summary>
<ComClass("0AF779AB-1E53-4DE6-839B-CD28F40B997B", "1D849F48-9205-4770-BE42-D81FA841B85D", "6D751E7D-CB2E-479A-AB0A-DF809177CD95")>
Public Class COmniScans
    Implements IOmniScans

    ''' <summary>
    ''' Becomes True only as the very last step of a successful Initialize and is cleared by
    ''' Terminate; the SQL getters return an empty string while it is False.
    ''' </summary>
    Private mbInitialized As Boolean
    ''' <summary>
    ''' Holds fundamentals arrays keyed by symbol, country, type, field and requested dates, each
    ''' stamped with the fundamentals-history date it was built from, so stale entries are detected
    ''' rather than served.
    ''' </summary>
    Private moFundamentalsCache As New CFundamentalDataCache
    ''' <summary>
    ''' Set to True just before InitializeOmniScans and cleared only when that call returns True, so
    ''' both a False return and an exception leave it True for IsCorrupted to report.
    ''' </summary>
    Private mbIsCorrupted As Boolean

    ''' <summary>
    ''' Shared by all instances; it exists only while UpdateLists or RunScanDynamically is running,
    ''' which is why every progress callback checks it for Nothing first.
    ''' </summary>
    Private Shared mfrmStatus As frmBatchDownload
    ''' <summary>
    ''' Holds a settings form opened modelessly by DoGroupTraderSettings until
    ''' CloseGroupTraderSettings reads, closes and disposes it; a modal call sets it to Nothing.
    ''' </summary>
    Private Shared mfrmGTSettings As frmGroupTraderSettings
    ''' <summary>
    ''' Set by AbortListsUpdate, cleared at the start of each batch run, and read by
    ''' ProcessIsCancelled, which goOneHistoryFile receives as its cancel query.
    ''' </summary>
    Private Shared mbUserAbort As Boolean

    Public Sub Initialize(ByVal sProfileDatabase As String, ByVal nSymbolType As enuSymbolType, ByVal bMaintenance As Boolean) _
        Implements IOmniScans.Initialize

        Dim sNativeInfo As String = String.Empty
        Dim bUpdateFundamentalsHistory As Boolean
        Dim dtFundamentalsHistoryLastUpdated As Date

        Try
            ' Tears down any earlier initialization so a repeated call starts clean; Terminate
            ' does nothing when the instance was never initialized.
            Terminate()

            ' These globals must be set before anything below, since IsInstalled,
            ' ChangeEntitlementsSettings and LastEntitledDate all read gsCountry and gnSymbolType
            ' rather than taking parameters.
            gsProfileDatabase = sProfileDatabase
            ' The country global is always set to "US" here, yet the branch below is chosen by
            ' GlobalCountry(), so the two may disagree.
            gsCountry = "US"
            gnSymbolType = nSymbolType

            Dim oDB As CClientDatabase
            ' The two candidate database file names differ only in their prefix character, "~"
            ' versus "_", both built from the symbol type's list name under the country folder.
            Dim sUnregisteredFilePath As String = gsRootPath & "\" & gsCountry & "\~" & SymbolTypeToList(nSymbolType) & ".osd"
            Dim sRegisteredFilePath As String = gsRootPath & "\" & gsCountry & "\_" & SymbolTypeToList(nSymbolType) & ".osd"

            ' The rename runs only when the "_" file is absent and the "~" file exists, so an
            ' existing "_" file is never overwritten; the 3 is handed to RenameFile, and a failure
            ' is logged while initialization carries on.
            If Not File.Exists(sRegisteredFilePath) AndAlso File.Exists(sUnregisteredFilePath) Then
                Try
                    RenameFile(sUnregisteredFilePath, sRegisteredFilePath, 3)
                Catch ex As Exception
                    LogError(ex, Err.Number, Err.Description, False)
                End Try
            End If

            ' Must run before goDBCD is used below and before the IsInstalled property, which
            ' returns False while goDBCD is Nothing.
            InitializeDataGlobals(bMaintenance, False)

            ' Checks the stored version of the symbols database for the globals set above; any
            ' mismatch with the expected version counts as not installed.
            gbOmniScanInstalled = IsInstalled
            If gbOmniScanInstalled Then
                ' Case-insensitive comparison, so "us" also takes the US branch.
                If String.Compare(GlobalCountry(), "US", True) = 0 Then
                    'set on entitlement discovery gbOmniScanEntitled

                    oDB = goDBCD.GetSymbolsDatabase("US", nSymbolType)
                    ' In this branch ChangeEntitlementsSettings is skipped, so any pending INI
                    ' entitlement value is left unapplied for a later start.
                    If oDB.IsOriginalDatabase Then
                        'original database files are always entitled because the user just installed the database and needs to press
                        'entitlement button to set entitlement or not.
                        gbOmniScanEntitled = True
                    Else
                        ' Applies any INI entitlement value to the database first, so the read on
                        ' the next line already sees the override.
                        ChangeEntitlementsSettings()
                        gbOmniScanEntitled = oDB.IsEntitledForOmniScan(GetOmniScanProductName)
                    End If

                    ' The import runs only when both hold: the database's history stamp is more
                    ' than 14 days old, and the bundled file carries a newer stamp. A database
                    ' stamp 20 days old with a file stamp 3 days old imports; a stamp 10 days old
                    ' skips the check entirely. A missing INI key reads as the zero date and so is
                    ' never newer.
                    bUpdateFundamentalsHistory = False
                    If Now.Subtract(oDB.FundamentalsHistoryLastUpdated).TotalDays > 14 Then
                        ' Reads the stamp from the bundled file with CIni, which the Using block
                        ' disposes afterwards.
                        Using oIni As New CIni(AppPath() & "\Database\~Stocks.otd", "Ini")
                            dtFundamentalsHistoryLastUpdated = oIni.LoadData("DBInfo", "FundamentalsHistoryLastUpdated", #12/30/1899#)
                            If dtFundamentalsHistoryLastUpdated > oDB.FundamentalsHistoryLastUpdated Then bUpdateFundamentalsHistory = True
                        End Using
                    End If
                    If bUpdateFundamentalsHistory Then
                        goMouse.Busy()
                        Try
                            'tell the user
                            goProcess.ProcessMajor = TL("Importing fundamentals history...")

                            ' Copies the whole FundamentalsHistory table from the bundled file
                            ' into the symbols database.
                            oDB.CopyTableFromExternalDB("FundamentalsHistory", AppPath() & "\Database\~Stocks.otd")
                            ' Stamping the database with the file's date means the next start sees
                            ' no newer file and skips the import.
                            oDB.FundamentalsHistoryLastUpdated = dtFundamentalsHistoryLastUpdated

                            'update status bar
                            goProcess.ProcessMajor = TL("Fundamentals history imported.")
                        Finally
                            ' Runs even when the copy throws, so the busy cursor is always
                            ' restored.
                            goMouse.Done()
                        End Try
                    End If
                Else
                    ' Outside the US the installed flag is cleared when no database exists, and
                    ' entitlement then simply mirrors installation.
                    oDB = goDBCD.GetSymbolsDatabase(GlobalCountry(), nSymbolType)
                    If oDB Is Nothing Then
                        gbOmniScanInstalled = False

                    End If
                    gbOmniScanEntitled = gbOmniScanInstalled
                End If

                ' Presumed corrupted until InitializeOmniScans succeeds, so a False return or an
                ' exception leaves the flag set.
                mbIsCorrupted = True
                If InitializeOmniScans(nSymbolType, True, True, bMaintenance) Then
                    mbIsCorrupted = False

                    ' Offers the restore only for an original database that is fully installed and
                    ' whose OmniScansListsRestored flag is not yet set.
                    If oDB.IsOriginalDatabase AndAlso goDBCD.IsDatabaseInstalled(gsCountry, nSymbolType, True) AndAlso Not oDB.OmniScansListsRestored Then
                        If goSymbolListManager.OmniScanBackupExists(False) Then
                            'if it's the first time OmniScans have been initialized, and only after a database update/reset,
                            'ask if we want to restore the OmniScans from the backup folder
                            Dim yesno As MsgBoxResult
                            Try
                                ' Under automated testing, or when the INI AutoTest key is True,
                                ' the answer is taken as Yes without showing a dialog.
                                If goGlobals.AutoTesting Or CIni.LoadStringBooleanFromIni(gsNirvanaINI, "Internal", "AutoTest", False) Then
                                    yesno = MsgBoxResult.Yes
                                Else
                                    yesno = MsgBox(TL("Would you like to restore your OmniScans lists from the automatic backup?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, TL("OmniScans Lists Restore"))
                                End If

                                If yesno = MsgBoxResult.Yes Then
                                    goSymbolListManager.RestoreFromBackup(False, True, False, True, True, False)
                                End If
                            Finally
                                ' In Finally, so the flag is set whether the user declines,
                                ' accepts or the restore throws; the question is therefore asked
                                ' at most once per database.
                                oDB.OmniScansListsRestored = True
                            End Try
                        End If
                    End If
                Else
                    ' When initialization fails, both flags are cleared and the US stock
                    ' fundamentals date is reset to the zero sentinel.
                    gbOmniScanInstalled = False
                    gbOmniScanEntitled = False
                    goDBCD.FundamentalsDate("US", enuSymbolType.enuSymbolTypeStock) = #12/30/1899#
                End If
            Else
                gbOmniScanEntitled = False
            End If

            If gbOmniScanInstalled Then
                ' Pending scan files are imported only when the US stock database is installed,
                ' whatever country was initialized.
                If CFileDatabase.IsDatabaseInstalled(gsRootPath, "US", enuSymbolType.enuSymbolTypeStock, True) Then
                    ImportScansFromImportFolder(AppPath() & "\ScanImports")
                End If
            End If

            ' Reached only when no exception was raised above, so a failed Initialize leaves
            ' IsInitialized False.
            mbInitialized = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Imports every file in the folder as a scan into the folder with ID "-1", analyzes each
    ''' imported list, and deletes each file afterwards.
    ''' </summary>
    Private Sub ImportScansFromImportFolder(ByVal sPath As String)
        Dim sScanPath As String
        Dim oScanList As CSymbolList
        Dim sFiles() As String

        Try
            If Not Directory.Exists(sPath) Then Exit Sub

            ' The lookup happens once, before the loop, and the same folder is used for every
            ' file.
            Dim oFolder As CSymbolListFolder = goSymbolListManager.FindFolderByID(Nothing, "-1")

            sFiles = Directory.GetFiles(sPath)

            ' The length test covers an empty folder, which makes Directory.GetFiles return an
            ' empty array.
            If sFiles Is Nothing OrElse sFiles.Length = 0 Then Exit Sub

            For Each sScanPath In sFiles
                ' The inner Try means one unreadable file is logged and skipped without stopping
                ' the remaining imports.
                Try
                    oScanList = goSymbolListManager.ImportScanFromFile(oFolder, sScanPath, False)
                    If Not oScanList Is Nothing Then goSymbolListManager.AnalyzeList(oScanList, True, True)
                Catch ex As Exception
                    LogError(ex, Err.Number, Err.Description, True)
                Finally
                    ' The file is deleted whether or not its import succeeded, so a file that
                    ' fails is not retried on the next start.
                    File.Delete(sScanPath)
                End Try
            Next
        Catch ex As Exception
            LogError(ex, Err.Number, Err.Description, True)
        End Try
    End Sub

    Public Sub Terminate()

        Dim sNativeInfo As String = String.Empty

        Try
            ' Makes Terminate safe to call repeatedly, including from Initialize before the first
            ' initialization.
            If Not mbInitialized Then Exit Sub

            ' The flag is cleared before TerminateOmniScans runs, so even a failing teardown
            ' leaves the instance marked uninitialized.
            mbInitialized = False
            TerminateOmniScans()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Sub ReloadOmniVestLists()

        Dim sNativeInfo As String = String.Empty

        Try
            ' Does nothing before the list manager exists.
            If Not goSymbolListManager Is Nothing Then
                goSymbolListManager.LoadOmniVest(Nothing)
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False at once when not entitled. Otherwise it shows a status form, registers the
    ''' history-file callbacks, makes sure the technical scans are initialized and analyzes the
    ''' lists; the result is True when at least one list was analyzed successfully.
    ''' </summary>
    Public Function UpdateLists(ByVal nSymbolType As enuSymbolType, ByVal bTechnical As Boolean, ByVal bFundamental As Boolean, ByVal bSelectedOnly As Boolean) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            If Not gbOmniScanEntitled Then Return False

            ' Cleared before the callbacks are registered so an abort from an earlier run cannot
            ' cancel this one.
            mbUserAbort = False
            mfrmStatus = New frmBatchDownload
            Try
                'position the download status form
                SetParent(mfrmStatus.Handle, gnAppWindow)
                mfrmStatus.Initialize(TL("OmniScan Update"), AddressOf AbortListsUpdate)
                CenterWindow(mfrmStatus.Handle, gnAppWindow, True)
                MoveToLeftOfFL(gnFLAppWindow, mfrmStatus.Handle)
                mfrmStatus.Show()
                mfrmStatus.Refresh()

                'status message
                mfrmStatus.SetStatusMessage(TL("Updating OmniScan Lists..."))
                mfrmStatus.SetProgressFile(0)

                ' From here goOneHistoryFile reports status and progress through this class's
                ' handlers, which forward to mfrmStatus, and asks ProcessIsCancelled whether to
                ' stop.
                goOneHistoryFile.InitializeStatus(AddressOf OnFileStatus, AddressOf OnFileProgress, AddressOf ProcessIsCancelled, AddressOf EnableCancel)

                'loading the technical scans will save us a lot of time later...
                mfrmStatus.SetProgressOverall(5)
                If Not goTechnicalScans.IsInitialized Then goTechnicalScans.Initialize(True)

                ' Overall progress reaches 10 here, and AnalyzeSymbolLists is given 90 more
                ' points, so a completed run ends at 100.
                mfrmStatus.SetProgressOverall(10)
                ' Called with no count-update filter, with forced analysis and with no field
                ' filter, so every list of the chosen kinds is analyzed.
                Dim bValue As Boolean = AnalyzeSymbolLists(nSymbolType, bSelectedOnly, False, bTechnical, bFundamental, True, Nothing, 90, mfrmStatus)

                ' Refreshes the hosted control, when one exists, so it shows the newly analyzed
                ' results.
                If Not gctlOmniScans Is Nothing Then gctlOmniScans.Reload()

                Return bValue

            Finally
                'dismiss the status bar
                mfrmStatus.Terminate()
                mfrmStatus = Nothing
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try


    End Function

    Public Function FieldsLastUpdated() As Date

        Dim sNativeInfo As String = String.Empty

        Try
            ' Always reports the current time rather than a stored stamp.
            Return Now()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function GetFields(ByRef atFields() As TypeOmniField) As Integer

        Dim sNativeInfo As String = String.Empty

        Try
            ' No Nothing check here, unlike GetGroups and the members near it.
            Return goFundamentalScans.GetFields(atFields)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function


    <CLSCompliant(False)>
    Public Function GetScanListsAnalyzedSQL(ByVal dbProfile As dao.Database) As String _
        Implements IOmniScans.GetScanListsAnalyzedSQL

        Dim sNativeInfo As String = String.Empty

        Try
            ' Returns an empty string until Initialize has completed.
            If Not mbInitialized Then Return ""
            ' Only this SQL getter passes the profile database on; the static, custom-group and
            ' positions getters below ignore their argument.
            Return goSymbolListManager.GetScanListsAnalyzedSQL(dbProfile)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CLSCompliant(False)>
    Public Function GetStaticListsAnalyzedSQL(ByVal dbProfile As dao.Database) As String _
        Implements IOmniScans.GetStaticListsAnalyzedSQL

        Dim sNativeInfo As String = String.Empty

        Try
            If Not mbInitialized Then Return ""
            Return goSymbolListManager.GetStaticListsAnalyzedSQL
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function


    <CLSCompliant(False)>
    Public Function GetCustomGroupsAnalyzedSQL(ByVal dbProfile As dao.Database) As String

        Dim sNativeInfo As String = String.Empty

        Try
            If Not mbInitialized Then Return ""
            Return goSymbolListManager.GetCustomGroupsAnalyzedSQL
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function GetPositionsAnalyzedSQL() As String _
        Implements IOmniScans.GetPositionsAnalyzedSQL

        Dim sNativeInfo As String = String.Empty

        Try
            If Not mbInitialized Then Return ""
            Return goSymbolListManager.GetPositionsListsAnalyzedSQL
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Returns an empty string when the list manager is missing or no list has that name, so
    ''' callers cannot tell those two cases apart.
    ''' </summary>
    Public Function ListIdFromListName(ByVal sListName As String) As String _
        Implements IOmniScans.ListIdFromListName

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oList As CSymbolList

            If goSymbolListManager Is Nothing Then
                Return String.Empty
            Else
                oList = goSymbolListManager.FindListByName(sListName)
                If oList Is Nothing Then
                    Return String.Empty
                Else
                    Return oList.ListID()
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' With bAnalyzedOnly, builds a new folder collection holding copies of the analyzed folders
    ''' only; otherwise it returns the manager's Folders as is. Returns Nothing before the list
    ''' manager exists.
    ''' </summary>
    Public Function GetLists(ByVal bAnalyzedOnly As Boolean) As CSymbolListFolderCollection

        Dim sNativeInfo As String = String.Empty

        Try

            If goSymbolListManager Is Nothing Then
                Return Nothing
            End If

            If bAnalyzedOnly Then
                'returns the object model of the internal lists hierarchy representing only analyzed lists
                Dim oFolder As CSymbolListFolder
                Dim oNewFolder As CSymbolListFolder

                Dim oNewFolders As New CSymbolListFolderCollection

                For Each oFolder In goSymbolListManager.Folders
                    If oFolder.IsAnalyzed Then
                        ' A fresh folder with the same name is filled by CopyTo, and passing True
                        ' there is what restricts the copied lists to analyzed ones.
                        oNewFolder = New CSymbolListFolder(oFolder.FolderName)
                        oFolder.CopyTo(oNewFolder, bAnalyzedOnly)
                        oNewFolders.AddFolder(oNewFolder)
                    End If
                Next

                Return oNewFolders
            Else
                'returns the object model of the internal lists hierarchy
                Return goSymbolListManager.Folders
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' bSelectedOnly is passed on as GetLists' analyzed-only flag; the folder hierarchy is then
    ''' flattened into one list in folder order.
    ''' </summary>
    Public Function GetOmniScansLists(ByVal bSelectedOnly As Boolean) As List(Of IOmniScansList) _
        Implements IOmniScans.GetOmniScansLists

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oFolders As CSymbolListFolderCollection = GetLists(bSelectedOnly)
            Dim oOSLists As New List(Of IOmniScansList)

            For Each oFolder As CSymbolListFolder In oFolders
                For Each oList As CSymbolList In oFolder.Lists
                    ' Each list is cast to IOmniScansList, so a list type that did not implement
                    ' the interface would raise InvalidCastException here.
                    oOSLists.Add(CType(oList, IOmniScansList))
                Next
            Next

            Return oOSLists
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function GetListsReferences(ByVal bAnalyzeOnly As Boolean, ByVal sBasedOn As String) As CSymbolListCollection

        Dim sNativeInfo As String = String.Empty

        Try
            Return goSymbolListManager.GetLists(bAnalyzeOnly, sBasedOn)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Returns a copy built from the found folder rather than the managed folder itself, so changes
    ''' by the caller do not reach the manager; Nothing when the ID is unknown.
    ''' </summary>
    Public Function GetFolder(ByVal sFolderId As String, ByVal bAnalyzedOnly As Boolean) As CSymbolListFolder

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oFolder As CSymbolListFolder = goSymbolListManager.FindFolderByID(Nothing, sFolderId)
            If oFolder Is Nothing Then Return Nothing

            Dim oNewFolder As New CSymbolListFolder(oFolder.FolderName)
            oFolder.CopyTo(oNewFolder, bAnalyzedOnly)
            Return oNewFolder

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Returns a new list carrying the original's name and folder ID, filled by CopyTo;
    ''' RunScanDynamically depends on getting this copy so it can rename and rewrite the list
    ''' freely.
    ''' </summary>
    Public Function GetList(ByVal sListId As String, ByVal bAnalyzedOnly As Boolean) As CSymbolList

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oList As CSymbolList = goSymbolListManager.FindListByID(Nothing, sListId)
            If oList Is Nothing Then Return Nothing

            Dim oNewList As New CSymbolList(oList.ListName, oList.FolderID)
            oList.CopyTo(oNewList, bAnalyzedOnly)
            Return oNewList

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function FindListByName(ByVal sListName As String) As CSymbolList

        Dim sNativeInfo As String = String.Empty

        Try
            Return goSymbolListManager.FindListByName(sListName)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Declines with a warning when the list is unknown or already a static symbol list; otherwise
    ''' duplicates it, and the duplicate's ID comes back through sNewListId.
    ''' </summary>
    Public Function ConvertOmniScanListToEditableList(ByVal sListId As String, ByRef sNewListId As String) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oList As CSymbolList = GetList(sListId, False)
            If oList Is Nothing Then
                MessageBox.Show(TL("OmniScan list not found."), TL("List Not Found"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            If oList.ListType = IOmniScansList.enuListType.enuStaticSymbolList Then
                MessageBox.Show(TL("This OmniScan list is already an editable list."), TL("Already an Editable List"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            Return goSymbolListManager.DuplicateMySymbolsList(oList, False, sNewListId)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Unlike GetList, no copy is made: the object FindListByID found is handed back as is.
    ''' </summary>
    Public Function GetListReference(ByVal sListId As String, ByVal bAnalyzedOnly As Boolean) As CSymbolList

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oList As CSymbolList = goSymbolListManager.FindListByID(Nothing, sListId)
            If oList Is Nothing Then Return Nothing
            Return oList

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Returns False for an unknown list; otherwise the symbols and their count come straight from
    ''' GetSymbols.
    ''' </summary>
    Public Function GetListSymbols(ByVal sListId As String, ByRef atSymbols() As TypeSymbol, ByRef nNumSymbols As Integer) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oList As CSymbolList = goSymbolListManager.FindListByID(Nothing, sListId)
            If oList Is Nothing Then Return False
            Return oList.GetSymbols(atSymbols, nNumSymbols, True)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function GetListSymbolsEx(ByVal sListId As String, ByRef atSymbols() As tSymbol, ByRef nNumSymbols As Integer) As Boolean

        Dim atInternal() As TypeSymbol
        Dim sNativeInfo As String = String.Empty

        Try
            Dim oList As CSymbolList = goSymbolListManager.FindListByID(Nothing, sListId)
            If oList Is Nothing Then Return False

            ' Fetches the internal symbol records first and converts them to tSymbol below only
            ' when that succeeds.
            If Not oList.GetSymbols(atInternal, nNumSymbols, True) Then Return False

            ' With zero symbols this is ReDim(-1), which yields an empty array rather than
            ' failing.
            ReDim atSymbols(nNumSymbols - 1)

            For m = 0 To nNumSymbols - 1
                atSymbols(m).sSymbol = atInternal(m).sSymbol
                atSymbols(m).sCountry = atInternal(m).sCountry
                atSymbols(m).sExchange = atInternal(m).sExchange
                ' The internal nType field is carried over into the external nSymbolType field.
                atSymbols(m).nSymbolType = atInternal(m).nType
                atSymbols(m).sSector = atInternal(m).sSector
                atSymbols(m).sGroup = atInternal(m).sGroup
                atSymbols(m).sSubGroup = atInternal(m).sSubGroup
            Next

            Return True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' This and the four methods after it return 0 with the arrays untouched when the fundamental
    ''' scans object is missing; otherwise the count and the filled ID and name arrays come from
    ''' goFundamentalScans.
    ''' </summary>
    Public Function GetSubGroups(ByRef anSubGroupIDs() As Integer, ByRef anSubGroupNames() As String) As Integer

        Dim sNativeInfo As String = String.Empty

        Try
            If goFundamentalScans Is Nothing Then Return 0

            Return goFundamentalScans.GetSubGroups(anSubGroupIDs, anSubGroupNames)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function GetGroups(ByRef anGroupIDs() As Integer, ByRef anGroupNames() As String) As Integer

        Dim sNativeInfo As String = String.Empty

        Try
            If goFundamentalScans Is Nothing Then Return 0

            Return goFundamentalScans.GetGroups(anGroupIDs, anGroupNames)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function GetSectors(ByRef anSectorIDs() As Integer, ByRef anSectorNames() As String) As Integer

        Dim sNativeInfo As String = String.Empty

        Try
            If goFundamentalScans Is Nothing Then Return 0

            Return goFundamentalScans.GetSectors(anSectorIDs, anSectorNames)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function GetETFFamilies(ByRef anIDs() As Integer, ByRef asNames() As String) As Integer Implements IOmniScans.GetETFFamilies

        Dim sNativeInfo As String = String.Empty

        Try
            If goFundamentalScans Is Nothing Then Return 0

            Return goFundamentalScans.GetETFFamilies(anIDs, asNames)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function GetETFCategories(ByRef anIDs() As Integer, ByRef asNames() As String) As Integer Implements IOmniScans.GetETFCategories

        Dim sNativeInfo As String = String.Empty

        Try
            If goFundamentalScans Is Nothing Then Return 0

            Return goFundamentalScans.GetETFCategories(anIDs, asNames)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function IsFolderAnalyzed(ByVal sFolderId As String) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oFolder As CSymbolListFolder = goSymbolListManager.FindFolderByID(Nothing, sFolderId)
            If oFolder Is Nothing Then Return False

            Return oFolder.IsAnalyzed
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function IsListAnalyzed(ByVal sListId As String) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oList As CSymbolList = goSymbolListManager.FindListByID(Nothing, sListId)
            If oList Is Nothing Then Return False

            ' A list counts as analyzed when it is analyzed itself or when any of its children is.
            Return (oList.IsAnalyzed Or oList.IsAnyChildAnalyzed)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public ReadOnly Property IsInitialized() As Boolean Implements IOmniScans.IsInitialized
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Return mbInitialized
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get
    End Property

    Public ReadOnly Property IsEntitledForOmniScans() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Return gbOmniScanEntitled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get
    End Property

    Public ReadOnly Property LastEntitledDate() As Date
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' The zero-date sentinel stands for "no date" when the database container is
                ' missing.
                If goDBCD Is Nothing Then Return #12/30/1899#
                Return goDBCD.LastOmniScanEntitledDate(gsCountry, gnSymbolType)
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get
    End Property

    Public Function QuotesLastUpdated(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date

        Dim sNativeInfo As String = String.Empty

        Try
            ' The same zero-date sentinel is returned when the database container is missing.
            If goDBCD Is Nothing Then Return #12/30/1899#
            Return goDBCD.LastUpdatedDate(sCountry, nSymbolType)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Checks the symbols database chosen by the current country and type globals, so the result
    ''' follows the last Initialize call.
    ''' </summary>
    Public ReadOnly Property IsInstalled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                If goDBCD Is Nothing Then Return False

                Dim oDB As CClientDatabase = goDBCD.GetSymbolsDatabase(gsCountry, gnSymbolType)
                If oDB Is Nothing Then Return False

                Return IsInstalled(oDB)
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A database is installed only when its stored version equals OMNISCAN_VERSION exactly;
    ''' Version compares component by component, so "2.5" and "2.5.0" are not equal. An empty
    ''' setting returns False, and a malformed one makes the Version constructor throw out of this
    ''' getter, which has no handler of its own.
    ''' </summary>
    Friend Shared ReadOnly Property IsInstalled(ByVal oDB As CClientDatabase) As Boolean
        Get
            Dim sInstalledVersion As String = oDB.Settings().LoadData("OmniScan", "Version", "")

            If sInstalledVersion.Length = 0 Then Return False
            Dim oInstalledVersion As Version = New Version(sInstalledVersion)

            Return oInstalledVersion.CompareTo(OMNISCAN_VERSION) = 0
        End Get
    End Property

    Public ReadOnly Property ETFDataReady() As Boolean Implements IOmniScans.ETFDataReady
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                If goSymbolListManager Is Nothing Then Return False
                Return goSymbolListManager.ETFDataReady
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The order of the checks matters: an uninstalled database is reported first, an original
    ''' database counts as just installed before its entitlement flag is read, and only then is
    ''' entitlement checked.
    ''' </summary>
    Public Shared Function GetOmniScanStatus(ByVal oDB As CClientDatabase) As enuOmniScanStatus

        Dim sNativeInfo As String = String.Empty

        Try
            If Not IsInstalled(oDB) Then
                Return enuOmniScanStatus.enuNotInstalled
            ElseIf oDB.IsOriginalDatabase() Then
                'standard way database is distributed is entitled for OmniScans
                Return enuOmniScanStatus.enuJustInstalled
            ElseIf Not oDB.IsEntitledForOmniScan(GetOmniScanProductName) Then
                Return enuOmniScanStatus.enuNotEntitled
            Else
                Return enuOmniScanStatus.enuOK
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Applies a one-off entitlement value from the INI file to the current symbols database and
    ''' also records an entitled date.
    ''' </summary>
    Friend Shared Sub ChangeEntitlementsSettings()
        'makes sure better entitlement settings of INI won't be overridden by database
        'settings files downloaded automatically
        Dim dDate As Date
        Dim nValue As Integer
        Dim oDB As CClientDatabase

        'read the setting
        Dim sKey As String = GetOmniScanProductName()
        ' Integer.MinValue marks a missing key, so an absent setting leaves the database
        ' untouched.
        nValue = LoadIntFromIni(gsNirvanaINI, "OmniScan", sKey, Integer.MinValue)
        If nValue = Integer.MinValue Then Exit Sub

        'change it in the database
        oDB = goDBCD.GetSymbolsDatabase(gsCountry, gnSymbolType)
        If oDB Is Nothing Then Exit Sub

        ' Any nonzero INI value grants entitlement, and zero revokes it.
        oDB.IsEntitledForOmniScan(sKey) = (nValue <> 0)

        ' The entitled date is the fundamentals date, or the last history date when the
        ' fundamentals date is still the zero sentinel.
        dDate = oDB.FundamentalsDate
        If dDate = #12/30/1899# Then dDate = oDB.LastHistDate
        oDB.LastOmniScanEntitledDate = dDate

        'remove the setting
        SaveStringToIni(gsNirvanaINI, "OmniScan", sKey, Nothing)

    End Sub

    Public ReadOnly Property IsCorrupted() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Return mbIsCorrupted
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

    End Property

    Public Function DatabasePath(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As String

        Dim sNativeInfo As String = String.Empty

        Try
            ' Returns the name goDBCD reports for that country and type.
            Return goDBCD.GetSymbolsDatabaseName(sCountry, nSymbolType)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Lists the active members of a group symbol by querying the symbols table with the filter
    ''' from the private GetComponentFilter. The filter is returned through sFilter, and the result
    ''' is the number of filled entries, with 0 for an unknown database or symbol or for a symbol
    ''' that yields no filter.
    ''' </summary>
    Public Function GetComponentSymbols(ByVal oComponentSymbol As CNSSymbol, ByRef aoSymbols() As CNSSymbol, ByRef sFilter As String) As Integer

        Dim oCmd As System.Data.Common.DbDataReader
        Dim sSQL As String
        Dim tInfo As TypeHistoryInfo
        Dim nCount As Int32

        Dim oDB As CClientDatabase
        Dim sNativeInfo As String = String.Empty

        Try
            ' Makes sure goDBCD exists, since this may be called without Initialize.
            InitializeDataGlobals(False, False)

            oDB = goDBCD.GetSymbolsDatabase(oComponentSymbol.Country, oComponentSymbol.SymbolType)
            If oDB Is Nothing Then Return 0

            If Not oDB.GetSymbolInfo(oComponentSymbol.Symbol, tInfo) Then Return 0

            sFilter = GetComponentFilter(tInfo.tSymbol)
            If sFilter.Length = 0 Then Return 0

            ' User-group members are queried through a join with SymbolStats, because that filter
            ' names a column outside the Symbols table; both SELECTs return the same four columns,
            ' read by name below.
            If goSecurity.AuthorizedGroupTrader3() AndAlso (tInfo.tSymbol.nClass And enuSymbolClass.enuUserGroup) <> 0 Then
                sSQL = String.Format("SELECT [Symbols].[Symbol]As [Symbol], [Country], [Exchange], [Type] FROM [Symbols] INNER JOIN [SymbolStats] ON [Symbols].[Symbol] = [SymbolStats].[Symbol] WHERE {0}", sFilter)
            Else
                sSQL = String.Format("SELECT [Symbol], [Country], [Exchange], [Type] FROM [Symbols] WHERE {0}", sFilter)
            End If

            oCmd = oDB.GetDataReaderEx(sSQL)
            ' An empty array makes the capacity test fire on the first row.
            ReDim aoSymbols(-1)
            Try
                Dim nSymbolNumField As Integer = oCmd.GetOrdinal("Symbol")
                Dim nCountryNumField As Integer = oCmd.GetOrdinal("Country")
                Dim nExchangeNumField As Integer = oCmd.GetOrdinal("Exchange")
                Dim nTypeNumField As Integer = oCmd.GetOrdinal("Type")
                While oCmd.Read()
                    ' Grows by 33 slots at a time: the first row gives ReDim(32), 33 slots; the
                    ' 34th row gives ReDim(65), 66 slots. The array is left oversized, so callers
                    ' must use the returned count, not the length.
                    If nCount >= aoSymbols.Length Then ReDim Preserve aoSymbols(nCount + 32)

                    aoSymbols(nCount) = New CNSSymbol
                    ' GetInt16 requires the Type column to be a 16-bit integer, otherwise the
                    ' reader throws.
                    aoSymbols(nCount).Initialize(oCmd.GetString(nSymbolNumField), oCmd.GetString(nCountryNumField), oCmd.GetString(nExchangeNumField), CType(oCmd.GetInt16(nTypeNumField), enuSymbolType))

                    nCount += 1
                End While
            Finally
                ' The reader is closed even when a row fails to convert.
                oCmd.Close()
            End Try

            Return nCount

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty string when the database or the symbol cannot be found; otherwise the
    ''' filter built by the private overload.
    ''' </summary>
    Public Function GetComponentFilter(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String

        Dim tInfo As TypeHistoryInfo
        Dim oDB As CClientDatabase
        Dim sNativeInfo As String = String.Empty

        Try
            InitializeDataGlobals(False, False)

            oDB = goDBCD.GetSymbolsDatabase(sCountry, nSymbolType)
            If oDB Is Nothing Then Return ""

            If Not oDB.GetSymbolInfo(sSymbol, tInfo) Then Return ""

            Return GetComponentFilter(tInfo.tSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function SymbolClass(ByVal sClass As String) As enuSymbolClass

        Dim sNativeInfo As String = String.Empty

        Try
            Return TypeSymbol.SymbolClassEnum(sClass)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function IsGroupSymbolClass(ByVal sClass As String) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            If goSecurity.AuthorizedGroupTrader3 Then
                ' Under this authorization user groups also count as groups; without it only the
                ' enuGroup flag does.
                Return (TypeSymbol.SymbolClassEnum(sClass) And (enuSymbolClass.enuGroup Or enuSymbolClass.enuUserGroup)) <> 0
            Else
                Return (TypeSymbol.SymbolClassEnum(sClass) And enuSymbolClass.enuGroup) <> 0
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function IsGroupSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef nSymbolClass As enuSymbolClass) As Boolean

        Dim tInfo As TypeHistoryInfo
        Dim sNativeInfo As String = String.Empty

        Try
            InitializeDataGlobals(False, False)

            ' Set before the lookup so the caller still gets a defined class when the symbol is
            ' not found.
            nSymbolClass = enuSymbolClass.enuDefault
            ' Looks the symbol up by country alone; nSymbolType and sExchange play no part in it.
            If Not goDBCD.GetSymbolInfo(sCountry, sSymbol, tInfo) Then Return False

            nSymbolClass = tInfo.tSymbol.nClass

            ' A symbol of group type gets the enuGroup flag added even when its stored class lacks
            ' it, and the caller sees that merged class.
            If tInfo.tSymbol.nType = enuSymbolType.enuSymbolTypeGroup Then
                nSymbolClass = nSymbolClass Or enuSymbolClass.enuGroup
            End If

            If goSecurity.AuthorizedGroupTrader3 Then
                Return ((nSymbolClass And enuSymbolClass.enuGroup) <> 0) Or ((nSymbolClass And enuSymbolClass.enuUserGroup) <> 0)
            Else
                Return (nSymbolClass And enuSymbolClass.enuGroup) <> 0
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Builds the WHERE clause that selects a group's members, or an empty string when no rule
    ''' applies. Checks run in order: group-type symbols by length, then user groups, then class
    ''' groups, so a symbol flagged as both user group and group takes the user-group path.
    ''' </summary>
    Private Function GetComponentFilter(ByVal tSymbol As TypeSymbol) As String

        Dim sFilter As String

        sFilter = ""

        If tSymbol.nType = enuSymbolType.enuSymbolTypeGroup Then
            ' Takes the characters after the first two: for a 5-character symbol "ABCDE" the
            ' filter becomes [MG_IG3]=CDE, for 4 characters it is two characters against [MG_IG2],
            ' and for 3 it is one against [MGSECT]; any other length gives no filter.
            Select Case tSymbol.sSymbol.Length
                Case 5 : sFilter = "[MG_IG3]=" & tSymbol.sSymbol.Substring(2, 3)
                Case 4 : sFilter = "[MG_IG2]=" & tSymbol.sSymbol.Substring(2, 2)
                Case 3 : sFilter = "[MGSECT]=" & tSymbol.sSymbol.Substring(2, 1)
            End Select
        ElseIf (tSymbol.nClass And enuSymbolClass.enuUserGroup) <> 0 Then
            If goSecurity.AuthorizedGroupTrader3() Then
                ' Without the authorization a user group gets no filter, so GetComponentSymbols
                ' returns 0 for it.
                sFilter = "[ParentSymbol]='" & SQLFixup(tSymbol.sSymbol) & "'"
            End If
        ElseIf (tSymbol.nClass And enuSymbolClass.enuGroup) <> 0 Then
            ' The * wildcards with the surrounding tildes match the symbol only as a whole
            ' tilde-delimited entry of MemberOf, so "AB" does not match inside "~ABC~".
            sFilter = "[MemberOf] LIKE '*~" & SQLFixup(tSymbol.sSymbol) & "~*'"
        End If

        ' Every non-empty filter is limited to rows whose Status is 'A' and wrapped in parentheses
        ' so it can be combined safely.
        If sFilter.Length <> 0 Then sFilter = "(" & sFilter & " AND [Status] = 'A')"

        Return sFilter

    End Function

    Public Function CacheFileEndDate() As Date

        Dim sNativeInfo As String = String.Empty

        Try
            ' Reports the zero-date sentinel when no history file object exists.
            If goOneHistoryFile Is Nothing Then Return #12/30/1899#
            Return goOneHistoryFile.EndDate
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Sub SetCacheFileNumBars(ByVal nNumBars As Integer)

        Dim sNativeInfo As String = String.Empty

        Try
            ' The INI value is saved even when the history file object is missing, so the setting
            ' still persists.
            CIni.SaveStringToIni(gsNirvanaINI, "OmniScan", "NumBarsCached", Format(nNumBars, ""))
            If goOneHistoryFile Is Nothing Then Exit Sub
            goOneHistoryFile.MaxNumBars = nNumBars
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Public Sub BackupCacheFile()

        Dim sNativeInfo As String = String.Empty

        Try
            If goOneHistoryFile Is Nothing Then Exit Sub
            goOneHistoryFile.BackupCacheFile()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Public Sub RestoreCacheFile()

        Dim sNativeInfo As String = String.Empty

        Try
            If goOneHistoryFile Is Nothing Then Exit Sub
            goOneHistoryFile.RestoreCacheFile()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Public Sub ReleaseCacheFileMemory(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType)

        Dim sNativeInfo As String = String.Empty

        Try
            If goOneHistoryFile Is Nothing Then Exit Sub

            ' Unloads the history file and then forces a collection so the freed memory is
            ' actually reclaimed; the country and type arguments are not used.
            goOneHistoryFile.Unload()

            ForceGC()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Sets bListExists and returns Nothing for an unknown list, leaving bStaticList unchanged.
    ''' Custom-group, static and OmniVest lists report static and return SQLText; any other list
    ''' returns SQLTextActive.
    ''' </summary>
    Public Function GetListFilter(ByVal sListID As String, ByVal bAnalyzedOnly As Boolean, ByRef bStaticList As Boolean, ByRef bListExists As Boolean) As String Implements IOmniScans.GetListFilter

        Dim sNativeInfo As String = String.Empty

        Try
            Dim oList As CSymbolList = GetList(sListID, bAnalyzedOnly)

            If oList Is Nothing Then
                bListExists = False
                Return Nothing
            End If

            bListExists = True

            If (oList.IsCustomGroup Or oList.IsStatic Or oList.IsOmniVest) Then
                bStaticList = True
                Return oList.SQLText
            Else
                bStaticList = False
                Return oList.SQLTextActive
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Friend Sub ResetFundamentalsCache()
        ' Safe to call at any time; clears every cached fundamentals array.
        If moFundamentalsCache Is Nothing Then Exit Sub
        moFundamentalsCache.Reset()
    End Sub

    ''' <summary>
    ''' Returns one value per requested date for the field, as a zero-filled array of nNumRec when
    ''' the database is missing. Results are cached, and a cached array counts only when its stamp
    ''' equals the current fundamentals-history date. The two earnings fields are turned from dates
    ''' into day counts.
    ''' </summary>
    Public Function GetFundamentalsSingle(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFundamental As enuFundamentalHistoricalField, ByVal adDates() As Date, ByVal nNumRec As Integer) As Single() _
        Implements IOmniScans.GetFundamentalsSingle

        Dim anData() As Single
        Dim sField As String
        Dim adDate() As Date
        Dim dtHistDate As Date
        Dim dtFundDate As Date

        Dim oDB As CClientDatabase
        Dim sNativeInfo As String = String.Empty

        Try

            If goDBCD Is Nothing OrElse Not goDBCD.IsDatabaseInstalled(sCountry, nSymbolType, False) Then
                Return New Single(nNumRec - 1) {}
            End If

            oDB = goDBCD.GetSymbolsDatabase(sCountry, nSymbolType)
            If oDB Is Nothing Then Return New Single(nNumRec - 1) {}

            sField = GetFundamentalFieldString(nFundamental)
            dtFundDate = goDBCD.FundamentalsHistoryLastUpdated(sCountry, nSymbolType)

            ' The exchange key is always String.Empty, so the sExchange argument never splits
            ' cache entries.
            anData = moFundamentalsCache.GetDataArraySingle(sSymbol, sCountry, String.Empty, nSymbolType, sField, adDates, nNumRec, dtHistDate)
            ' A changed history stamp invalidates every older entry: the data is rebuilt below and
            ' re-added with the new stamp.
            If anData IsNot Nothing And dtFundDate = dtHistDate Then Return anData

            If nFundamental <> enuFundamentalHistoricalField.enuEarningsDate And
                nFundamental <> enuFundamentalHistoricalField.enuDaysToEarnings Then

                anData = oDB.GetFundamentalsTypeSingle(sSymbol, sField, adDates)
            Else
                ' Both earnings enums read the same date column and are converted into day counts
                ' below.
                adDate = oDB.GetFundamentalsTypeDate(sSymbol, sField, adDates)
                anData = New Single(adDate.Length - 1) {}
                Dim nPrevDate As Integer = 0
                ' nPrevDate points at the earnings date in effect. Unknown dates give
                ' Single.MinValue and advance it; when a bar passes the current earnings date it
                ' jumps to that bar's own entry. With bars on days 4 and 6 and earnings entries 5
                ' and 9: day 4 gives 1; day 6 is past 5, so it switches to 9 and gives 3.
                For nCurDate As Integer = 0 To adDates.Length - 1
                    If adDate(nPrevDate) <= #12/30/1899# Then
                        'if no date is given, we set the value to an impossibly low number so there will never be the condition EPS < .EarningsDateDiff...
                        anData(nCurDate) = Single.MinValue
                        nPrevDate += 1
                    Else
                        If adDates(nCurDate) > adDate(nPrevDate) Then nPrevDate = nCurDate
                        ' DateDiff runs from the bar to the earnings date, so an upcoming report
                        ' gives a positive count of days.
                        anData(nCurDate) = CInt(DateDiff(DateInterval.Day, adDates(nCurDate), adDate(nPrevDate)))
                    End If
                Next
            End If

            ' Stored with the current history stamp, so it stays valid until that stamp changes.
            moFundamentalsCache.AddDataArraySingle(sSymbol, sCountry, String.Empty, nSymbolType, sField, adDates, nNumRec, anData, dtFundDate)

            Return anData
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Same cache-then-database flow as GetFundamentalsSingle, but the raw dates are returned
    ''' without conversion.
    ''' </summary>
    Public Function GetFundamentalsDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFundamental As enuFundamentalHistoricalField, ByVal adDates() As Date, ByVal nNumRec As Integer) As Date() _
        Implements IOmniScans.GetFundamentalsDate

        Dim adData() As Date
        Dim dtHistDate As Date
        Dim dtFundDate As Date
        Dim sField As String

        Dim oDB As CClientDatabase
        Dim sNativeInfo As String = String.Empty

        Try
            If goDBCD Is Nothing OrElse Not goDBCD.IsDatabaseInstalled(sCountry, nSymbolType, False) Then
                Return New Date(nNumRec - 1) {}
            End If

            oDB = goDBCD.GetSymbolsDatabase(sCountry, nSymbolType)
            If oDB Is Nothing Then Return New Date(nNumRec - 1) {}

            dtFundDate = goDBCD.FundamentalsHistoryLastUpdated(sCountry, nSymbolType)

            sField = GetFundamentalFieldString(nFundamental)
            adData = moFundamentalsCache.GetDataArrayDate(sSymbol, sCountry, String.Empty, nSymbolType, sField, adDates, nNumRec, dtHistDate)
            If adData IsNot Nothing And dtFundDate = dtHistDate Then Return adData

            adData = oDB.GetFundamentalsTypeDate(sSymbol, sField, adDates)
            moFundamentalsCache.AddDataArrayDate(sSymbol, sCountry, String.Empty, nSymbolType, sField, adDates, nNumRec, adData, dtFundDate)

            Return adData
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Maps each supported field to its column name; both earnings fields share one column, and any
    ''' other value throws ApplicationException, which the callers' filter may or may not catch.
    ''' </summary>
    Private Function GetFundamentalFieldString(ByVal nFundamentalField As enuFundamentalHistoricalField) As String

        Select Case nFundamentalField
            Case enuFundamentalHistoricalField.enuBasicEPS : Return "EPS"
            Case enuFundamentalHistoricalField.enuNetIncome : Return "NETINC"
            Case enuFundamentalHistoricalField.enuOperatingIncome : Return "OPINC"
            Case enuFundamentalHistoricalField.enuCashAndEquivalents : Return "CASHEQ"
            Case enuFundamentalHistoricalField.enuFreeCashFlow : Return "CASHFLW"
            Case enuFundamentalHistoricalField.enuNetCashFromOperatingActivities : Return "CASHOP"
            Case enuFundamentalHistoricalField.enuTotalDebtEquityRatio : Return "DEBTEQ"
            Case enuFundamentalHistoricalField.enuOperatingProfit : Return "EBIT"
            Case enuFundamentalHistoricalField.enuOperatingIncomeBeforeDepreciation : Return "EBITDA"
            Case enuFundamentalHistoricalField.enuGrossMargin : Return "GMRG"
            Case enuFundamentalHistoricalField.enuLTMProfitMarginFromTotalOperations : Return "LTMPMRG"
            Case enuFundamentalHistoricalField.enuEarningsDate, enuFundamentalHistoricalField.enuDaysToEarnings : Return "EarningsDate"
            Case enuFundamentalHistoricalField.enuEarningsEstimate : Return "EarningsEstimate"
            Case Else : Throw New ApplicationException("Field " & nFundamentalField & " not supported.")
        End Select

    End Function

    ''' <summary>
    ''' Returns True only when the dialog ends with OK and the symbol is not blank after trimming;
    ''' sInputSymbol is still assigned on OK even when it is blank.
    ''' </summary>
    Public Function GetInputSymbol(ByVal sInitialSymbol As String, ByRef sInputSymbol As String) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            Dim ofrm As New frmSymbolsInput(sInitialSymbol)

            Try
                If ofrm.ShowDialog = DialogResult.OK Then
                    sInputSymbol = ofrm.Symbol
                    Return (sInputSymbol.Trim.Length <> 0)
                End If
                Return False
            Finally
                ' Closed and disposed in Finally, so the dialog is released on every path.
                ofrm.Close()
                ofrm.Dispose()
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Function Correlation(ByVal oChildDP As INSDP, ByVal oParentDP As INSDP, ByVal nCorrPeriods As Integer, ByVal nEMAPeriods As Integer, ByVal nSecantPeriods As Integer) As Single

        Dim afChildClose() As Single
        Dim afParentClose() As Single
        Dim sNativeInfo As String = String.Empty

        Try
            ' Returns 0 when either series is empty, so a missing series cannot be told apart from
            ' a computed zero; Beta and RelativeStrength below do the same.
            If Not GetAlignedArrays(oChildDP, oParentDP, afChildClose, afParentClose) Then Return 0

            Return modGroupCalculations.Correlation(afChildClose, afParentClose, nCorrPeriods, nEMAPeriods, nSecantPeriods)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Function Beta(ByVal oChildDP As INSDP, ByVal oParentDP As INSDP, ByVal nCorrelationPeriods As Integer) As Single

        Dim afChildClose() As Single
        Dim afParentClose() As Single
        Dim sNativeInfo As String = String.Empty

        Try
            If Not GetAlignedArrays(oChildDP, oParentDP, afChildClose, afParentClose) Then Return 0

            Return modGroupCalculations.GroupBeta(afChildClose, afParentClose, nCorrelationPeriods)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Function RelativeStrength(ByVal oChildDP As INSDP, ByVal oParentDP As INSDP, ByVal nPeriods As Integer) As Single

        Dim afChildClose() As Single
        Dim afParentClose() As Single
        Dim sNativeInfo As String = String.Empty

        Try
            If Not GetAlignedArrays(oChildDP, oParentDP, afChildClose, afParentClose) Then Return 0

            Return modGroupCalculations.GroupRelativeStrength(afChildClose, afParentClose, nPeriods)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Function GetFieldDouble(ByRef tSymbol As tSymbol, ByVal sField As String, ByRef dValue As Double) As Boolean

        Dim sNativeInfo As String = String.Empty
        Dim tOmniSymbol As TypeSymbol

        Try
            InitializeDataGlobals(False, False)

            ' Converts the external symbol to the internal type before the lookup; tSymbol itself
            ' is not changed here.
            tOmniSymbol.FromOTSymbol(tSymbol)
            Return goDBCD.GetFieldDouble(tOmniSymbol, sField, dValue)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Copies both data providers into bar arrays and lets modGroupCalculations.GetClose produce
    ''' the paired close arrays; returns False when either side has no records.
    ''' </summary>
    Private Function GetAlignedArrays(ByVal oChildDP As INSDP, ByVal oParentDP As INSDP, ByRef afChildClose() As Single, ByRef afParentClose() As Single) As Boolean
        Dim atChildBars() As TypeBar
        Dim atParentBars() As TypeBar
        Dim nIndex As Integer

        If oChildDP.NumRec = 0 Or oParentDP.NumRec = 0 Then Return False

        'First build a set of bars based on the child
        'Do not use direct assignment, otherwise some sneaky bug in .NET changes prices by a very small amount
        ReDim atChildBars(oChildDP.NumRec - 1)
        For nIndex = 0 To oChildDP.NumRec - 1
            ' Each date and OHLCV value is copied field by field; the parent loop below does the
            ' same.
            atChildBars(nIndex).dDate = oChildDP.Date(nIndex)
            atChildBars(nIndex).tQuote.SetQuote(oChildDP.Open(nIndex), oChildDP.High(nIndex), oChildDP.Low(nIndex), oChildDP.Close(nIndex), oChildDP.Volume(nIndex))
        Next

        ReDim atParentBars(oParentDP.NumRec - 1)
        For nIndex = 0 To oParentDP.NumRec - 1
            atParentBars(nIndex).dDate = oParentDP.Date(nIndex)
            atParentBars(nIndex).tQuote.SetQuote(oParentDP.Open(nIndex), oParentDP.High(nIndex), oParentDP.Low(nIndex), oParentDP.Close(nIndex), oParentDP.Volume(nIndex))
        Next

        Return modGroupCalculations.GetClose(atChildBars, atParentBars, afChildClose, afParentClose)
    End Function

    ''' <summary>
    ''' Picks lists by folder, basis and changed fields, then analyzes them one by one while
    ''' updating the status form. Returns True when at least one list was analyzed successfully. A
    ''' cancel leaves at once with whatever value was reached and skips the final progress and
    ''' completion messages.
    ''' </summary>
    Friend Shared Function AnalyzeSymbolLists(ByVal nSymbolType As enuSymbolType, ByVal bSelectedOnly As Boolean, ByVal bCountsUpdate As Boolean,
                                       ByVal bTechnical As Boolean, ByVal bFundamental As Boolean, ByVal bForce As Boolean,
                                       ByVal colFieldsUpdated As StringCollection, ByVal dOverallPercent As Double, ByVal frmStatus As frmBatchDownload) As Boolean

        Dim lstListsToUpdate As New ArrayList

        ' Technical analysis needs the history cache file, so it is created first when absent.
        If bTechnical And Not goOneHistoryFile.Exists Then goOneHistoryFile.Create()

        Dim bAnalyze As Boolean
        Dim oLists As CSymbolListCollection
        Dim nStartTick As Long
        Dim nOverallProgressStart As Integer
        Dim nList As Integer
        Dim oList As CSymbolList
        Dim sErrors As String
        Dim sType As String = SymbolTypeToList(nSymbolType)

        frmStatus.SetStatusMessage(TL("%1: Updating lists...", sType))
        frmStatus.SetProgressFile(0)

        nStartTick = Date.Now.Ticks
        ' Progress already shown on the form is the base that this run's dOverallPercent is added
        ' to.
        nOverallProgressStart = frmStatus.ProgressOverall()

        'create a list of selected lists to update
        oLists = goSymbolListManager.GetLists(bSelectedOnly AndAlso Not bCountsUpdate, "")

        For nList = 0 To oLists.Count - 1
            ' Lists in folder "7" are never analyzed here.
            If oLists(nList).FolderID = "7" Then Continue For

            ' On a selected-only count update, unanalyzed lists in folder "5" are skipped, while
            ' lists in other folders are all kept.
            If bCountsUpdate AndAlso
                oLists(nList).FolderID = "5" AndAlso
                bSelectedOnly AndAlso
                Not oLists(nList).IsAnalyzed Then Continue For

            ' "F" lists follow the fundamental flag and "D" or "M" lists follow the technical
            ' flag; a list with any other basis is never analyzed.
            bAnalyze = ((oLists(nList).BasedOn() = "F" And bFundamental) Or
                           ((oLists(nList).BasedOn = "D" Or oLists(nList).BasedOn = "M") And bTechnical))

            ' A field filter that is Nothing or empty keeps every qualifying list; otherwise a
            ' list is kept only when it uses one of the updated fields.
            If bAnalyze AndAlso
                (colFieldsUpdated Is Nothing OrElse colFieldsUpdated.Count = 0 OrElse
                oLists(nList).ContainsAnyField(colFieldsUpdated)) Then lstListsToUpdate.Add(oLists(nList))
        Next

        'analyze all lists
        For nList = 0 To lstListsToUpdate.Count - 1
            ' Lets the form repaint and process its cancel button between lists.
            Application.DoEvents()

            If frmStatus.Cancelled Then
                'we cannot allow cancel because the ScanList field would have been updated for the folder record
                'and not every symbol's record, hence resulting and out-of-sync situation.  If we do want to
                'allow cancel, then we will need to mark somewhere an out-of-sync condition and correct it
                'when the update resumes.  This would unnecessarily complicate the logic.  Also, this would also
                'require something when switching to a different profile.  Gimme a break...
                'My bad, let's not introduce a bug on a known fact.
                Log("{0}: Updating lists cancelled.", sType)
                Exit Function
            End If
            oList = CType(lstListsToUpdate(nList), CSymbolList)

            Log("{0}: Updating list {1}...", sType, oList.ListName)
            frmStatus.SetStatusMessageMinor(TL("Updating %1...", oList.ListName))

            ' A failed list is logged with its errors and the loop moves on, so one bad list does
            ' not stop the others.
            If Not goSymbolListManager.AnalyzeList(oList, bForce, True, sErrors) Then
                Log("{0}, {1}: {2}", sType, oList.ListName, sErrors)
            Else
                AnalyzeSymbolLists = True
            End If

            frmStatus.SetProgressFile(CInt(100 * nList / lstListsToUpdate.Count()))
            frmStatus.SetProgressOverall(nOverallProgressStart + CInt(dOverallPercent * nList / lstListsToUpdate.Count))
            ' A brief sleep gives other threads a moment between lists.
            Threading.Thread.Sleep(1)
        Next
        ' The timing message reports how many lists were fetched, not how many were analyzed.
        TraceTiming(nStartTick, String.Format("Updating {0} lists took ", oLists.Count))

        frmStatus.SetProgressOverall(nOverallProgressStart + CInt(dOverallPercent))
        frmStatus.SetStatusMessage(TL("%1: Updating lists completed.", sType))

    End Function

    ''' <summary>
    ''' Registered as the abort callback of both status forms; bFormClosed is ignored and any abort
    ''' just sets the shared flag.
    ''' </summary>
    Friend Sub AbortListsUpdate(ByVal bFormClosed As Boolean)

        mbUserAbort = True

    End Sub

    Public Function AnalyzeList(ByVal oSymbolList As CSymbolList, ByVal bForce As Boolean, ByRef sErrors As String) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            If goSymbolListManager Is Nothing Then Return False
            Return goSymbolListManager.AnalyzeList(oSymbolList, bForce, True, sErrors)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Replays a scan bar by bar over a date range and stores, for each date, the symbols that
    ''' passed into DynamicScanSymbols. It works on a copy of the list whose rules are merged into
    ''' one technical formula, evaluates it across each start-list symbol's bars, keeps at most
    ''' TopSymbolsCount per date when sorted, and finally stamps the last run date. The first day
    ''' used comes back through dActualStartDate.
    ''' </summary>
    Public Sub RunScanDynamically(ByVal sScanId As String,
                                   ByVal dStartDate As Date, ByVal dEndDate As Date,
                                   ByVal bFullRun As Boolean, ByRef dActualStartDate As Date)

        Dim sNativeInfo As String = String.Empty

        Try
            Dim sErrors As String = String.Empty
            Dim sSQL As String
            Dim bTechnical As Boolean = False
            Dim oIndi As New OTIndi2016.CIndicatorLib
            Dim oList As CSymbolList
            Dim dOriginalMarketDate As Date
            Dim bOriginalMarketPeriod As Boolean
            Dim dtLastRunDate As Date
            Dim oSortBy As CVBAFuncFloat
            Dim oCriteria As CVBAFuncBool
            Dim oDP As COTDPBase
            Dim atCSymbols() As TypeSymbol
            Dim nCSymbols As Integer
            Dim dictSymbols As Dictionary(Of String, TypeSymbol)
            Dim anReject() As Boolean
            Dim anSortBy() As Single
            Dim bIsDescending As Boolean
            Dim bIsAscending As Boolean

            Dim nNumBars As Integer
            Dim nFirstBar As Integer
            Dim nIndex As Integer
            Dim nStartIndex As Integer
            Dim nLastBar As Integer
            Dim dSortBy As Double
            Dim lProgressStart As Integer
            Dim nNumSymbols As Integer

            Dim nBar As Integer
            Dim nStart As Integer
            Dim nEnd As Integer
            Dim nStep As Integer
            Dim oTP As INSTradePeriodPC

            Dim dictDateResults As SortedDictionary(Of Date, SortedDictionary(Of Double, TypeSymbol))
            Dim dictCurDate As SortedDictionary(Of Double, TypeSymbol)

            ' GetList returns a copy, so the renaming and rule rewriting below never touch the
            ' managed list.
            oList = GetList(sScanId, False)
            If oList Is Nothing Then Exit Sub

            mbUserAbort = False
            bOriginalMarketPeriod = goProfile.FixedMarketDate
            dOriginalMarketDate = goProfile.MarketDate

            ' The status form is shared, so any form left by an earlier run, such as one kept open
            ' after a compile error, is disposed before a new one is made.
            If mfrmStatus IsNot Nothing Then
                mfrmStatus.Terminate()
                mfrmStatus.Dispose()
                mfrmStatus = Nothing
            End If
            mfrmStatus = New frmBatchDownload
            Try
                goProcess.ProcessMajor = TL("Updating %1 Scan Dynamically...", oList.ListName)
                mfrmStatus.ProgressFileEnabled = False
                SetParent(mfrmStatus.Handle, gnAppWindow)
                mfrmStatus.Initialize(TL("OmniScan Dynamic Update"), AddressOf AbortListsUpdate)
                CenterWindow(mfrmStatus.Handle, gnAppWindow, True)
                MoveToLeftOfFL(gnFLAppWindow, mfrmStatus.Handle)
                mfrmStatus.Show()
                mfrmStatus.Refresh()
                mfrmStatus.SetStatusMessage(TL("Updating scan dynamically..."))
                mfrmStatus.SetProgressOverall(0)

                'get those num bars in the past
                oTP = goTradePeriodMgr.DefaultTP(enuPeriodicity.enuPeriodDaily, 1)

                dtLastRunDate = goProfile.DynamicScanLastRunDate(sScanId)
                ' An incremental run needs all three: no full run requested, no edit since the
                ' last run, and a last run later than the fixed cutoff. It then resumes at the
                ' next trade date after the last run and deletes only rows from there on;
                ' otherwise every row for the scan is deleted and the run starts at the trade date
                ' after dStartDate.
                If Not bFullRun AndAlso oList.LastEdited <= dtLastRunDate AndAlso dtLastRunDate > #1/1/2015# Then
                    dActualStartDate = oTP.NextTradeDate(dtLastRunDate.Date)

                    goGlobals.gdbProfile.Execute(String.Format("DELETE FROM [DynamicScanSymbols] WHERE [List]='{0}' AND [Date] >= #{1}#", SQLFixup(sScanId), DateFormatToUS(dActualStartDate.Date)), dao.RecordsetOptionEnum.dbFailOnError)
                Else
                    'clear the results first.  Lest any symbol results hang in the past...
                    goGlobals.gdbProfile.Execute(String.Concat("DELETE FROM [DynamicScanSymbols] WHERE [List]='", SQLFixup(sScanId), "'"), dao.RecordsetOptionEnum.dbFailOnError)

                    dActualStartDate = oTP.NextTradeDate(dStartDate.Date)
                End If
                goProfile.CleanupDynamicScanCache(sScanId)

                ' Counts trading bars from the actual start to the end date, inclusive, with a
                ' floor of one.
                nNumSymbols = oTP.NumTradeBarsBetween(dActualStartDate, dEndDate) + 1
                If nNumSymbols <= 0 Then nNumSymbols = 1

                ' Matching ignores case, and the first record seen for a symbol wins, so a symbol
                ' shared by several start lists is scanned once.
                dictSymbols = New Dictionary(Of String, TypeSymbol)(StringComparer.CurrentCultureIgnoreCase)
                For Each oFilteredList As CSymbolList In oList.StartLists
                    If oFilteredList.GetSymbols(atCSymbols, nCSymbols, False) Then
                        For m = 0 To nCSymbols - 1
                            If Not dictSymbols.ContainsKey(atCSymbols(m).sSymbol) Then dictSymbols.Add(atCSymbols(m).sSymbol, atCSymbols(m))
                        Next
                    End If
                Next
                oList.ListName = String.Concat(oList.ListName, "_DynamicScans_")
                oList.DynamicScanList = True

                ' Merges every rule into one AND-ed expression: rules A, B and C become "(A) AND
                ' (B) AND (C)". Rule 0 is indexed directly, so the list needs at least one
                ' criteria rule.
                Dim sSelectLine As String = String.Concat("(", oList.CriteriaRules(0).RuleText, ")")
                For n = 1 To oList.CriteriaRules.Count - 1
                    sSelectLine = String.Concat(sSelectLine, " AND (", oList.CriteriaRules(n).RuleText, ")")
                Next
                oList.CriteriaRules.Clear()
                oList.CriteriaRules.Add(New CCriteriaRule(sSelectLine, String.Empty, enuCriteriaRuleType.enuTechnicalFormula))
                ' On failure the message stays on the form; because sErrors is now non-empty, the
                ' Finally block leaves the form open and sets the process text to "Error".
                If Not oList.Compile(sErrors) Then
                    mfrmStatus.SetStatusMessage(TL("Failed to compile the scan: %1", sErrors))
                    Log("{0}: {1}", oList.ListName, sErrors)
                    Exit Sub
                End If

                dictSymbols = New Dictionary(Of String, TypeSymbol)(StringComparer.CurrentCultureIgnoreCase)
                For Each oFilteredList As CSymbolList In oList.StartLists
                    If oFilteredList.GetSymbols(atCSymbols, nCSymbols, False) Then
                        For m = 0 To nCSymbols - 1
                            If Not dictSymbols.ContainsKey(atCSymbols(m).sSymbol) Then dictSymbols.Add(atCSymbols(m).sSymbol, atCSymbols(m))
                        Next
                    End If
                Next
                ' The criteria function, and the sort function when the list sorts, are created
                ' from the list's file name with fixed suffixes.
                oCriteria = New CVBAFuncBool(oList.ListFileName() & "_1")
                If oList.HasSortCriteria Then oSortBy = New CVBAFuncFloat(oList.ListFileName() & "_Sort_1")
                dictDateResults = New SortedDictionary(Of Date, SortedDictionary(Of Double, TypeSymbol))
                bIsDescending = (nNumSymbols > 10)
                ' The sort is ascending when SortOrder starts with "A" in any case; anything else
                ' is treated as descending.
                bIsAscending = oList.SortOrder.ToUpper.StartsWith("A")
                ' Loads 250 bars beyond the span from the requested start to the end, measured
                ' from dStartDate even on an incremental run.
                nNumBars = oTP.NumTradeBarsBetween(dStartDate, dEndDate) + 250
                For Each oTSymbol In dictSymbols.Values
                    If mfrmStatus.Cancelled Then
                        Log("{0}: Updating dynamic scan canceled.", oList.ListName)
                        Exit For
                    End If
                    goTechnicalScans.LoadDPData(oTSymbol, nNumBars, True, oDP)
                    If oDP IsNot Nothing AndAlso oDP.NumRec > 0 Then
                        ' Symbols whose data ends before the actual start date contribute nothing
                        ' and are skipped.
                        If oDP.Date(oDP.NumRec - 1) < dActualStartDate Then Continue For

                        ' FindRecordByDate may land before the start or return a negative index.
                        ' The fallback scans forward for the first bar on or after the start: with
                        ' bars on days 3, 5 and 8, a start of day 6 and a hit on day 5, the scan
                        ' picks day 8. If none is found the symbol is skipped.
                        nFirstBar = oDP.FindRecordByDate(dActualStartDate)
                        If nFirstBar < 0 Then nFirstBar = 0
                        If oDP.Date(nFirstBar) < dActualStartDate Then
                            nIndex = nFirstBar + 1
                            nFirstBar = -1
                            Do While nIndex < oDP.NumRec
                                If oDP.Date(nIndex) >= dActualStartDate Then
                                    nFirstBar = nIndex
                                    Exit Do
                                End If
                                nIndex += 1
                            Loop
                        End If
                        If nFirstBar < 0 Then Continue For

                        ' The formula is evaluated over every loaded bar, not just the window, so
                        ' it sees the earlier history; a True entry in anReject is what keeps a
                        ' bar below.
                        If Not oCriteria.GetBooleanData(oDP, 0, oDP.NumRec - 1, oIndi, Nothing, Nothing, anReject) Then Continue For
                        If oSortBy IsNot Nothing Then
                            If Not oSortBy.GetFloatData(oDP, oIndi, anSortBy) Then Continue For
                        End If

                        For m = nFirstBar To oDP.NumRec - 1
                            If Not anReject(m) Then Continue For
                            ' Results are grouped by calendar date, so the time part of a bar's
                            ' date is dropped.
                            If Not dictDateResults.TryGetValue(oDP.Date(m).Date, dictCurDate) Then
                                dictCurDate = New SortedDictionary(Of Double, TypeSymbol)
                                dictDateResults.Add(oDP.Date(m).Date, dictCurDate)
                            End If
                            If oSortBy Is Nothing Then
                                ' Without a sort, the key is the running count 0, 1, 2 and so on,
                                ' which keeps symbols in the order they were found.
                                dictCurDate.Add(dictCurDate.Count, oTSymbol)
                            Else
                                ' Equal sort values are nudged by one millionth in the direction
                                ' of the sort, so the symbol found first stays ahead: ascending,
                                ' two 12.5 values become 12.5 and 12.500001; descending, 12.5 and
                                ' 12.499999.
                                dSortBy = Math.Round(anSortBy(m), 6)
                                Do While dictCurDate.ContainsKey(dSortBy)
                                    If bIsAscending Then
                                        dSortBy += 0.000001
                                    Else
                                        dSortBy -= 0.000001
                                    End If
                                Loop
                                dictCurDate.Add(dSortBy, oTSymbol)
                            End If
                            nStartIndex += 1
                        Next
                    End If

                    nLastBar += 1
                    ' The text is refreshed every 100 symbols, and the loading phase fills the
                    ' first 60 percent of overall progress.
                    If nLastBar Mod 100 = 0 Then mfrmStatus.SetStatusMessage(TL("Updating scan dynamically (%1 stocks out of %2)...", nLastBar, dictSymbols.Count))
                    mfrmStatus.SetProgressOverall(CInt(60.0 * nLastBar / dictSymbols.Count))
                    Application.DoEvents()
                Next
                ' A cancel during loading writes nothing, although rows deleted earlier stay
                ' deleted, and the last-run stamp is not updated.
                If mfrmStatus.Cancelled Then
                    Log("{0}: Updating dynamic scan canceled.", oList.ListName)
                    Exit Sub
                End If

                nLastBar = 0
                lProgressStart = mfrmStatus.ProgressOverall
                For m = 0 To dictDateResults.Count - 1
                    If mfrmStatus.Cancelled Then
                        Log("{0}: Saving dynamic scan results canceled.", oList.ListName)
                        Exit For
                    End If
                    dictCurDate = dictDateResults.Values(m)
                    ' Unsorted and ascending results are walked from the smallest key, descending
                    ' ones from the largest, so the best values come first.
                    If Not oList.HasSortCriteria OrElse bIsAscending Then
                        nStart = 0
                        nEnd = dictCurDate.Values.Count - 1
                        nStep = 1
                    Else
                        nStart = dictCurDate.Values.Count - 1
                        nEnd = 0
                        nStep = -1
                    End If
                    nBar = 0
                    For n = nStart To nEnd Step nStep
                        If mfrmStatus.Cancelled Then
                            Log("{0}: Saving dynamic scan results canceled.", oList.ListName)
                            Exit For
                        End If
                        ' The TopSymbolsCount cap applies only to sorted scans; an unsorted scan
                        ' stores every symbol that passed on that date.
                        If oList.HasSortCriteria AndAlso nBar >= oList.TopSymbolsCount Then Exit For

                        ' One row per symbol per date, with text values passed through SQLFixup
                        ' and the date written in US format.
                        sSQL = String.Format("INSERT INTO [DynamicScanSymbols] ([List],[Date],[Symbol],[Country],[Exchange],[SymbolType]) VALUES ('{0}','{1}','{2}','{3}','{4}',{5})", SQLFixup(sScanId), DateFormatToUS(dictDateResults.Keys(m)), SQLFixup(dictCurDate.Values(n).sSymbol), SQLFixup(dictCurDate.Values(n).sCountry), SQLFixup(dictCurDate.Values(n).sExchange), CInt(dictCurDate.Values(n).nType))
                        goGlobals.gdbProfile.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)

                        nBar += 1
                    Next
                    mfrmStatus.SetStatusMessage(TL("Saving the dynamic scan results for %1...", dictDateResults.Keys(m).ToShortDateString))
                    ' Saving fills the remaining 40 percent from wherever loading ended, using the
                    ' count from before this date is added.
                    mfrmStatus.SetProgressOverall(lProgressStart + CInt(40.0 * nLastBar / dictDateResults.Count))

                    nLastBar += 1
                    Application.DoEvents()
                Next
                ' Only a run that was not canceled gets the stamp. After a cancel during saving,
                ' the next incremental run reuses the old stamp and deletes the same range,
                ' removing the partial rows.
                If Not mfrmStatus.Cancelled Then goProfile.DynamicScanLastRunDate(sScanId) = Now()
            Finally
                ' With no compile error, the form is closed and the process text reports whether
                ' the run was canceled or completed.
                If sErrors = String.Empty Then
                    goProcess.ProcessMajor = If(mfrmStatus.Cancelled, TL("Dynamic scan analysis canceled."), TL("Dynamic scan analysis completed."))
                    mfrmStatus.Terminate()
                    mfrmStatus = Nothing
                Else
                    goProcess.ProcessMajor = "Error"
                End If
            End Try
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Public Property SubscriptionsLastUpdatedLocalTime(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Return goDBCD.SubscriptionsLastUpdatedLocalTime(sCountry, nSymbolType)
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get

        Set(ByVal dSubscriptionsLastUpdated As Date)
            ' The setter writes straight through to goDBCD and has no exception handler of its
            ' own.
            goDBCD.SubscriptionsLastUpdatedLocalTime(sCountry, nSymbolType) = dSubscriptionsLastUpdated
        End Set

    End Property

    ''' <summary>
    ''' This and the next three handlers are the callbacks given to goOneHistoryFile; the form-based
    ''' ones do nothing when no status form is open.
    ''' </summary>
    Private Sub OnFileStatus(ByVal sMessage As String)
        If mfrmStatus Is Nothing Then Exit Sub

        mfrmStatus.SetStatusMessageMinor(sMessage)
    End Sub

    Private Sub OnFileProgress(ByVal nProgress As Integer)
        If mfrmStatus Is Nothing Then Exit Sub

        mfrmStatus.SetProgressFile(nProgress)
    End Sub

    Private Function ProcessIsCancelled() As Boolean
        Return mbUserAbort
    End Function

    Private Sub EnableCancel(ByVal bEnable As Boolean)
        If mfrmStatus Is Nothing Then Exit Sub

        mfrmStatus.SetCancelable(bEnable)
    End Sub

    ''' <summary>
    ''' Modal use shows the dialog, copies the settings back into the ByRef structures only on OK
    ''' and disposes the form. Modeless use keeps the form in the shared field, shows it and returns
    ''' True at once, leaving the caller to collect the settings through CloseGroupTraderSettings.
    ''' </summary>
    Public Function DoGroupTraderSettings(ByVal bModal As Boolean, ByRef asField() As String, ByRef asCaption() As String, ByVal nNumFields As Integer, ByRef tGroupSettings As TypeGroupTraderSettings, ByRef tETFSettings As TypeGroupTraderSettings) As Boolean

        Dim ofrm As frmGroupTraderSettings
        Dim odr As DialogResult
        Dim sNativeInfo As String = String.Empty

        Try
            ofrm = New frmGroupTraderSettings()
            ofrm.Initialize(asField, asCaption, nNumFields, tGroupSettings, tETFSettings)
            If bModal Then
                Try
                    ' A modal call clears the shared reference, so CloseGroupTraderSettings then
                    ' finds no form to close.
                    mfrmGTSettings = Nothing
                    odr = ofrm.ShowDialog()
                    If odr = DialogResult.OK Then
                        ofrm.GetSettings(tGroupSettings, tETFSettings)
                    End If
                Finally
                    ofrm.Dispose()
                End Try
            Else
                mfrmGTSettings = ofrm
                ofrm.Show()
                odr = DialogResult.OK
            End If
            Return (odr = DialogResult.OK)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Does nothing without an open modeless form; otherwise it optionally copies the settings out,
    ''' then closes, disposes and forgets the form so a later call finds nothing to close.
    ''' </summary>
    Public Sub CloseGroupTraderSettings(ByVal bSaveSettings As Boolean, ByRef tGroupSettings As TypeGroupTraderSettings, ByRef tETFSettings As TypeGroupTraderSettings)

        Dim sNativeInfo As String = String.Empty

        Try
            If mfrmGTSettings Is Nothing Then Exit Sub

            If bSaveSettings Then
                mfrmGTSettings.GetSettings(tGroupSettings, tETFSettings)
            End If

            mfrmGTSettings.Close()
            mfrmGTSettings.Dispose()
            mfrmGTSettings = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

End Class
