Option Explicit On

Imports System.IO
Imports DrasaDex
Imports OTUtility2016
Imports OTVBA2016

' The folders and symbol lists of the lists database (goSymbolListManager): loaded from and saved to its tables
' Folders, Lists and ListSymbols.
Public Class CSymbolListManager

    ''' <summary>
    ''' A single connection serves every read and write of the lists database. RestoreFromBackup
    ''' closes it before overwriting the file.
    ''' </summary>
    Private ReadOnly moDB As CADOConnection
    ''' <summary>
    ''' The database file path; BackupPath appends ".bak" to it.
    ''' </summary>
    Private ReadOnly msPath As String
    ''' <summary>
    ''' The in-memory model. Load rebuilds it from the tables and Save writes all of it back.
    ''' </summary>
    Public ReadOnly Folders As New CSymbolListFolderCollection

    Public Sub New(ByVal sListsDatabase As String)
        msPath = sListsDatabase
        moDB = New CADOConnection("Data Source=" & sListsDatabase)
        ' The tables are created in two groups. When Lists is missing, the first three are
        ' created; when ListCriteria is missing, the rule tables are created. A file that already
        ' has only the first group gets the second added. Every table has a Position column
        ' because Load orders by it.
        If Not moDB.TableExists("Lists") Then
            moDB.ExecuteNonQuery("CREATE TABLE [Folders] ([FolderID] TEXT(50), [FolderName] TEXT(255), [Position] LONG)")
            moDB.ExecuteNonQuery("CREATE TABLE [Lists] ([ListID] TEXT(50), [ListName] TEXT(255), [FolderID] TEXT(50), [ListType] SHORT, [BasedOn] TEXT(50), [SQLText] MEMO, [IsAnalyzed] BIT, [IsAlwaysAnalyzed] BIT, [LastEdited] DATETIME, [SortOrder] TEXT(255), [TopSymbolsCount] LONG, [Position] LONG, [SortFormula] MEMO)")
            moDB.ExecuteNonQuery("CREATE TABLE [ListSymbols] ([ListID] TEXT(50), [Symbol] TEXT(50), [Country] TEXT(50), [Exchange] TEXT(50), [Type] SHORT, [Position] LONG)")
        End If
        If Not moDB.TableExists("ListCriteria") Then
            moDB.ExecuteNonQuery("CREATE TABLE [ListCriteria] ([ListID] TEXT(50), [RuleText] MEMO, [FieldName] TEXT(255), [RuleType] SHORT, [Position] LONG)")
            moDB.ExecuteNonQuery("CREATE TABLE [ListStarts] ([ListID] TEXT(50), [StartListID] TEXT(50), [Position] LONG)")
        End If
        ' Loading here means Folders is filled as soon as the manager exists.
        Load()
    End Sub

    Public Sub Load()
        ' Maps ListID to list, filled while the lists are read, so the symbol, criteria and start
        ' rows can be attached by ID. Rows whose ListID is not in it are ignored, and with a
        ' duplicate ListID the last list read wins.
        Dim colLists As New Dictionary(Of String, CSymbolList)
        Folders.Clear()
        Dim rs As Common.DbDataReader = moDB.GetDataReader("SELECT * FROM [Folders] ORDER BY [Position]")
        Do While rs.Read
            ' The FolderID from the row replaces the GUID made by the folder's constructor.
            Folders.AddFolder(New CSymbolListFolder(CStr(rs("FolderName"))) With {.FolderID = CStr(rs("FolderID"))})
        Loop
        rs.Close()
        rs = moDB.GetDataReader("SELECT * FROM [Lists] ORDER BY [Position]")
        Do While rs.Read
            ' A list whose folder was not loaded is skipped. Since it never enters colLists, its
            ' symbols, rules and start IDs are skipped too.
            Dim oFolder As CSymbolListFolder = FindFolderByID(Nothing, CStr(rs("FolderID")))
            If oFolder Is Nothing Then Continue Do
            ' Text and date columns go through the ScreenForNull helpers with defaults, so NULL
            ' becomes "" or Now. ListType, the two flags and TopSymbolsCount are converted
            ' directly.
            Dim oList As New CSymbolList(CStr(rs("ListName")), oFolder.FolderID) With {
                .ListID = CStr(rs("ListID")), .ListType = CType(rs("ListType"), IOmniScansList.enuListType), .BasedOn = StringScreenForNull(rs, "BasedOn", ""),
                .SQLText = StringScreenForNull(rs, "SQLText", ""), .IsAnalyzed = CBool(rs("IsAnalyzed")), .IsAlwaysAnalyzed = CBool(rs("IsAlwaysAnalyzed")),
                .LastEdited = DateScreenForNull(rs, "LastEdited", Now), .SortOrder = StringScreenForNull(rs, "SortOrder", ""), .TopSymbolsCount = CInt(rs("TopSymbolsCount")),
                .SortFormula = StringScreenForNull(rs, "SortFormula", "")}
            oFolder.Lists.Add(oList)
            colLists(oList.ListID) = oList
        Loop
        rs.Close()
        rs = moDB.GetDataReader("SELECT * FROM [ListSymbols] ORDER BY [Position]")
        Do While rs.Read
            Dim oList As CSymbolList = Nothing
            If colLists.TryGetValue(CStr(rs("ListID")), oList) Then
                ' ListSymbols has no sector or group columns, so loaded symbols carry only symbol,
                ' country, exchange and type.
                oList.AddSymbol(New TypeSymbol With {.sSymbol = CStr(rs("Symbol")), .sCountry = StringScreenForNull(rs, "Country", ""),
                                                     .sExchange = StringScreenForNull(rs, "Exchange", ""), .nType = CType(rs("Type"), enuSymbolType)})
            End If
        Loop
        rs.Close()
        rs = moDB.GetDataReader("SELECT * FROM [ListCriteria] ORDER BY [Position]")
        Do While rs.Read
            Dim oList As CSymbolList = Nothing
            ' Rules are added in Position order, which is their index within the list as written
            ' by Save.
            If colLists.TryGetValue(CStr(rs("ListID")), oList) Then oList.CriteriaRules.Add(New CCriteriaRule(CStr(rs("RuleText")), StringScreenForNull(rs, "FieldName", ""), CType(CInt(rs("RuleType")), enuCriteriaRuleType)))
        Loop
        rs.Close()
        rs = moDB.GetDataReader("SELECT * FROM [ListStarts] ORDER BY [Position]")
        Do While rs.Read
            Dim oList As CSymbolList = Nothing
            ' Start IDs are kept as strings here and resolved only when StartLists is read.
            If colLists.TryGetValue(CStr(rs("ListID")), oList) Then oList.StartListIDs.Add(CStr(rs("StartListID")))
        Loop
        rs.Close()
    End Sub

    ''' <summary>
    ''' Rewrites the whole database. Every row of all five tables is deleted, then every folder,
    ''' list, rule, start ID and symbol is inserted again from memory.
    ''' </summary>
    Public Sub Save()
        Dim atSymbols() As TypeSymbol = Nothing
        Dim nNumSymbols As Integer
        ' nPosition is never reset between folders, so list positions are numbered across all
        ' folders. Load orders lists by Position alone and adds each to its folder, so the order
        ' within each folder survives a save and load.
        Dim nPosition As Integer
        ' Child rows are deleted before Lists and Folders.
        moDB.ExecuteNonQuery("DELETE FROM [ListSymbols]")
        moDB.ExecuteNonQuery("DELETE FROM [ListCriteria]")
        moDB.ExecuteNonQuery("DELETE FROM [ListStarts]")
        moDB.ExecuteNonQuery("DELETE FROM [Lists]")
        moDB.ExecuteNonQuery("DELETE FROM [Folders]")
        For Each oFolder As CSymbolListFolder In Folders
            ' A folder's Position is its index in Folders.
            moDB.Execute("PARAMETERS pID Text, pName Text, pPosition Long; INSERT INTO [Folders] ([FolderID], [FolderName], [Position]) VALUES (pID, pName, pPosition)",
                         oFolder.FolderID, oFolder.FolderName, Folders.IndexOf(oFolder))
            For Each oList As CSymbolList In oFolder.Lists
                moDB.Execute("PARAMETERS pID Text, pName Text, pFolder Text, pType Short, pBasedOn Text, pSQL LongText, pAnalyzed Bit, pAlways Bit, pEdited DateTime, pSort Text, pTop Long, pPosition Long; " &
                             "INSERT INTO [Lists] ([ListID], [ListName], [FolderID], [ListType], [BasedOn], [SQLText], [IsAnalyzed], [IsAlwaysAnalyzed], [LastEdited], [SortOrder], [TopSymbolsCount], [Position]) " &
                             "VALUES (pID, pName, pFolder, pType, pBasedOn, pSQL, pAnalyzed, pAlways, pEdited, pSort, pTop, pPosition)",
                             oList.ListID, oList.ListName, oFolder.FolderID, CShort(oList.ListType), oList.BasedOn, oList.SQLText, oList.IsAnalyzed, oList.IsAlwaysAnalyzed,
                             oList.LastEdited, oList.SortOrder, oList.TopSymbolsCount, nPosition)
                nPosition += 1
                ' The sort formula is written by a separate UPDATE that finds the row just
                ' inserted by its ListID.
                moDB.Execute("PARAMETERS pID Text, pSort LongText; UPDATE [Lists] SET [SortFormula] = pSort WHERE [ListID] = pID", oList.ListID, oList.SortFormula)
                ' Rule and start-list positions restart at 0 for each list.
                For n As Integer = 0 To oList.CriteriaRules.Count - 1
                    moDB.Execute("PARAMETERS pID Text, pRule LongText, pField Text, pType Short, pPosition Long; INSERT INTO [ListCriteria] ([ListID], [RuleText], [FieldName], [RuleType], [Position]) VALUES (pID, pRule, pField, pType, pPosition)",
                                 oList.ListID, oList.CriteriaRules(n).RuleText, oList.CriteriaRules(n).FieldName, CShort(oList.CriteriaRules(n).RuleType), n)
                Next
                For n As Integer = 0 To oList.StartListIDs.Count - 1
                    moDB.Execute("PARAMETERS pID Text, pStart Text, pPosition Long; INSERT INTO [ListStarts] ([ListID], [StartListID], [Position]) VALUES (pID, pStart, pPosition)", oList.ListID, oList.StartListIDs(n), n)
                Next
                ' With bAnalyzedOnly False, the held symbols of every list are saved, including
                ' those of scans not analyzed.
                oList.GetSymbols(atSymbols, nNumSymbols, False)
                For n As Integer = 0 To nNumSymbols - 1
                    moDB.Execute("PARAMETERS pID Text, pSymbol Text, pCountry Text, pExchange Text, pType Short, pPosition Long; " &
                                 "INSERT INTO [ListSymbols] ([ListID], [Symbol], [Country], [Exchange], [Type], [Position]) VALUES (pID, pSymbol, pCountry, pExchange, pType, pPosition)",
                                 oList.ListID, atSymbols(n).sSymbol, atSymbols(n).sCountry, atSymbols(n).sExchange, CShort(atSymbols(n).nType), n)
                Next
            Next
        Next
    End Sub

    Public Function FindFolderByID(ByVal oFolders As CSymbolListFolderCollection, ByVal sFolderID As String) As CSymbolListFolder
        ' Nothing means the manager's own Folders. A missing ID returns Nothing.
        If oFolders Is Nothing Then oFolders = Folders
        Dim nIndex As Integer = oFolders.IndexOf(sFolderID)
        Return If(nIndex < 0, Nothing, oFolders.Item(nIndex))
    End Function

    Public Function FindListByID(ByVal oFolder As CSymbolListFolder, ByVal sListID As String) As CSymbolList
        ' A linear search over the folder's lists, or over every folder when oFolder is Nothing.
        ' The ID must match exactly, including case, and the first match is returned.
        For Each oList As CSymbolList In AllLists(oFolder)
            If oList.ListID = sListID Then Return oList
        Next
        Return Nothing
    End Function

    Public Function FindListByName(ByVal sListName As String) As CSymbolList
        ' The name compare ignores case; the first match in folder order is returned.
        For Each oList As CSymbolList In AllLists(Nothing)
            If String.Compare(oList.ListName, sListName, True) = 0 Then Return oList
        Next
        Return Nothing
    End Function

    ' The lists (the analyzed ones only, when asked) that are based on sBasedOn, or all when it is empty.
    Public Function GetLists(ByVal bAnalyzedOnly As Boolean, ByVal sBasedOn As String) As CSymbolListCollection
        ' sBasedOn is compared exactly, including case.
        Dim oLists As New CSymbolListCollection
        For Each oList As CSymbolList In AllLists(Nothing)
            If bAnalyzedOnly AndAlso Not oList.IsAnalyzed Then Continue For
            If sBasedOn <> "" AndAlso oList.BasedOn <> sBasedOn Then Continue For
            oLists.Add(oList)
        Next
        Return oLists
    End Function

    Private Function AllLists(ByVal oFolder As CSymbolListFolder) As List(Of CSymbolList)
        Dim colLists As New List(Of CSymbolList)
        For Each oEachFolder As CSymbolListFolder In Folders
            ' A folder is matched by reference, so a folder object that is not in Folders yields
            ' an empty list.
            If oFolder Is Nothing OrElse oEachFolder Is oFolder Then colLists.AddRange(oEachFolder.Lists.Cast(Of CSymbolList))
        Next
        Return colLists
    End Function

    ' Analyzes a scan: the symbols it starts from (its start lists, else the active symbols of the symbols
    ' database) that pass its SQL and fundamental rules over the symbols database and its technical criteria
    ' at the last bar, sorted by its sort formula and cut to its top count. Static lists are analyzed as they are.
    Public Function AnalyzeList(ByVal oList As CSymbolList, ByVal bForce As Boolean, ByVal bSave As Boolean, Optional ByRef sErrors As String = "") As Boolean
        sErrors = ""
        ' Static, custom-group and OmniVest lists keep their members and are only marked analyzed.
        If oList.IsStatic OrElse oList.IsCustomGroup OrElse oList.IsOmniVest Then oList.IsAnalyzed = True : Return True
        ' An analyzed scan is redone only when bForce is set.
        If oList.IsAnalyzed AndAlso Not bForce Then Return True
        ' The symbols database for the current gsCountry and gnSymbolType. It is Nothing when
        ' goDBCD is not set, and may be Nothing from GetSymbolsDatabase as well.
        Dim oDB As CClientDatabase = If(goDBCD Is Nothing, Nothing, goDBCD.GetSymbolsDatabase(gsCountry, gnSymbolType))
        Dim asConditions As New List(Of String)
        If oList.SQLText <> "" Then asConditions.Add("(" & oList.SQLText & ")")
        ' The scan SQL and each fundamental rule are put in parentheses and joined with AND. SQL
        ' "Price > 5" and rule "PE < 20" give "... WHERE [Status] = 'A' AND (Price > 5) AND (PE <
        ' 20)".
        asConditions.AddRange(oList.CriteriaRules.Where(Function(r) r.RuleType = enuCriteriaRuleType.enuFundamentalSQL).Select(Function(r) "(" & r.RuleText & ")"))
        ' colPassed stays Nothing when there is no database, which lets every start-list symbol
        ' through below.
        Dim colPassed As HashSet(Of String) = Nothing
        Dim colSymbols As New List(Of TypeSymbol)
        If oDB IsNot Nothing Then
            Dim sSQL As String = "SELECT [Symbol], [Country], [Exchange], [Type] FROM [Symbols] WHERE [Status] = 'A'" & String.Concat(asConditions.Select(Function(c) " AND " & c))
            colPassed = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each dr As DataRow In oDB.GetDataTable(sSQL).Rows
                colPassed.Add(CStr(dr("Symbol")))
                ' A NULL country becomes gsCountry and a NULL exchange becomes "".
                colSymbols.Add(New TypeSymbol With {.sSymbol = CStr(dr("Symbol")), .sCountry = If(IsDBNull(dr("Country")), gsCountry, CStr(dr("Country"))), .sExchange = If(IsDBNull(dr("Exchange")), "", CStr(dr("Exchange"))), .nType = CType(CInt(dr("Type")), enuSymbolType)})
            Next
        ElseIf asConditions.Count > 0 Then
            sErrors = TL("The symbols database is not installed.")
            Return False
        End If
        ' When there are start lists, their symbols replace the database result. Only analyzed or
        ' static start lists count. Symbols are deduplicated ignoring case, with the first one
        ' seen kept, and must appear in colPassed whenever the database was queried.
        If oList.StartListIDs.Count > 0 Then
            Dim colStart As New Dictionary(Of String, TypeSymbol)(StringComparer.OrdinalIgnoreCase)
            Dim atSymbols() As TypeSymbol = Nothing, nNumSymbols As Integer
            For Each oStart As CSymbolList In oList.StartLists
                If Not oStart.GetSymbols(atSymbols, nNumSymbols, True) Then Continue For
                For n As Integer = 0 To nNumSymbols - 1
                    If Not colStart.ContainsKey(atSymbols(n).sSymbol) AndAlso (colPassed Is Nothing OrElse colPassed.Contains(atSymbols(n).sSymbol)) Then colStart.Add(atSymbols(n).sSymbol, atSymbols(n))
                Next
            Next
            colSymbols = colStart.Values.ToList
        End If
        ' The technical stage runs only when there are technical rules or a sort order.
        If oList.TechnicalFormula <> "" OrElse oList.HasSortCriteria Then
            ' A compile failure returns False with sErrors set, leaving the list's symbols and
            ' IsAnalyzed as they were.
            If Not oList.Compile(sErrors) Then Return False
            Dim oCriteria As CVBAFuncBool = If(oList.TechnicalFormula <> "", New CVBAFuncBool(oList.ListFileName & "_1"), Nothing)
            Dim oSortBy As CVBAFuncFloat = If(oList.HasSortCriteria, New CVBAFuncFloat(oList.ListFileName & "_Sort_1"), Nothing)
            Dim oIndi As New OTIndi2016.CIndicatorLib
            Dim colSorted As New List(Of KeyValuePair(Of Single, TypeSymbol))
            If goTechnicalScans Is Nothing Then goTechnicalScans = New CTechnicalScans
            For Each tSymbol As TypeSymbol In colSymbols
                Dim oDP As COTDPBase = Nothing
                ' Loads up to 250 bars per symbol; a symbol whose data does not load is dropped.
                If Not goTechnicalScans.LoadDPData(tSymbol, 250, True, oDP) Then Continue For
                ' The criteria are evaluated only at the last bar, since the start and end index
                ' passed are both nLast.
                Dim nLast As Integer = oDP.NumRec - 1
                Dim abPass() As Boolean = Nothing, afSort() As Single = Nothing
                ' A symbol passes only when the evaluation succeeds and abPass is True at the last
                ' bar.
                If oCriteria IsNot Nothing AndAlso Not (oCriteria.GetBooleanData(oDP, nLast, nLast, oIndi, Nothing, Nothing, abPass) AndAlso abPass(nLast)) Then Continue For
                If oSortBy IsNot Nothing AndAlso Not oSortBy.GetFloatData(oDP, oIndi, afSort) Then Continue For
                ' The key is the sort value at the last bar, or 0 when there is no sort formula.
                colSorted.Add(New KeyValuePair(Of Single, TypeSymbol)(If(afSort Is Nothing, 0, afSort(nLast)), tSymbol))
            Next
            If oSortBy IsNot Nothing Then
                ' OrderBy and OrderByDescending keep tied symbols in their original order. With
                ' SortOrder "Asc", keys 3, 1, 2 become 1, 2, 3; with "Desc" they become 3, 2, 1.
                colSorted = If(oList.SortOrder.ToUpper.StartsWith("A"), colSorted.OrderBy(Function(kv) kv.Key), colSorted.OrderByDescending(Function(kv) kv.Key)).ToList
                ' With 50 passing symbols and TopSymbolsCount 10, the first 10 after sorting
                ' remain.
                If oList.TopSymbolsCount > 0 Then colSorted = colSorted.Take(oList.TopSymbolsCount).ToList
            End If
            colSymbols = colSorted.Select(Function(kv) kv.Value).ToList
            If goOneHistoryFile IsNot Nothing Then goOneHistoryFile.Save()
        End If
        ' The symbols are replaced only after every stage has succeeded.
        oList.ClearSymbols()
        For Each tSymbol As TypeSymbol In colSymbols
            oList.AddSymbol(tSymbol)
        Next
        oList.IsAnalyzed = True
        ' With bSave set, Save rewrites the whole database, not only this list.
        If bSave Then Save()
        Return True
    End Function

    ' A scan file ([Scan] Name, BasedOn, SQL, SortOrder, SortFormula, Top, Rule1.. and Rule1Type.. "T" technical or
    ' "F" fundamental) added to the folder, or to the imported scans' folder "-1".
    Public Function ImportScanFromFile(ByVal oFolder As CSymbolListFolder, ByVal sPath As String, ByVal bSave As Boolean) As CSymbolList
        Dim sName As String = CIni.LoadStringFromIni(sPath, "Scan", "Name", "")
        ' A file without a Name imports nothing and returns Nothing.
        If sName = "" Then Return Nothing
        ' With no folder given, a folder with FolderID "-1" is built and passed to
        ' Folders.AddFolder.
        If oFolder Is Nothing Then oFolder = Folders.AddFolder(New CSymbolListFolder(TL("Imported Scans")) With {.FolderID = "-1"})
        ' Imported scans are custom lists, and BasedOn defaults to "F". Top goes through Val, so
        ' text that does not start with a number gives 0, which means no limit.
        Dim oList As New CSymbolList(sName, oFolder.FolderID) With {.ListType = IOmniScansList.enuListType.enuCustomList,
            .BasedOn = CIni.LoadStringFromIni(sPath, "Scan", "BasedOn", "F"), .SQLText = CIni.LoadStringFromIni(sPath, "Scan", "SQL", ""),
            .SortOrder = CIni.LoadStringFromIni(sPath, "Scan", "SortOrder", ""), .SortFormula = CIni.LoadStringFromIni(sPath, "Scan", "SortFormula", ""),
            .TopSymbolsCount = CInt(Val(CIni.LoadStringFromIni(sPath, "Scan", "Top", "0")))}
        ' Rules are read as Rule1, Rule2 and onward, stopping at the first missing or empty one. A
        ' file with Rule1 and Rule3 but no Rule2 imports only Rule1.
        Dim n As Integer = 1
        Do
            Dim sRule As String = CIni.LoadStringFromIni(sPath, "Scan", "Rule" & n, "")
            If sRule = "" Then Exit Do
            ' Type "F" in any case makes a fundamental SQL rule; a missing or other type makes a
            ' technical formula.
            oList.CriteriaRules.Add(New CCriteriaRule(sRule, "", If(CIni.LoadStringFromIni(sPath, "Scan", "Rule" & n & "Type", "T").ToUpper = "F", enuCriteriaRuleType.enuFundamentalSQL, enuCriteriaRuleType.enuTechnicalFormula)))
            n += 1
        Loop
        ' The new list starts out not analyzed, so it needs AnalyzeList before it has symbols.
        oFolder.Lists.Add(oList)
        If bSave Then Save()
        Return oList
    End Function

    ' An editable (static) copy of a list's symbols in the list's folder.
    Public Function DuplicateMySymbolsList(ByVal oList As CSymbolList, ByVal bAnalyzedOnly As Boolean, ByRef sNewListId As String) As Boolean
        Dim oFolder As CSymbolListFolder = FindFolderByID(Nothing, oList.FolderID)
        ' Returns False, and adds nothing, when the list's folder is not loaded.
        If oFolder Is Nothing Then Return False
        ' The copy is static by default, and its name is built by TL from "%1 (Editable)" with the
        ' source list's name.
        Dim oNewList As New CSymbolList(TL("%1 (Editable)", oList.ListName), oFolder.FolderID)
        Dim atSymbols() As TypeSymbol = Nothing, nNumSymbols As Integer
        ' When GetSymbols returns False (a scan not analyzed, with bAnalyzedOnly set), the copy is
        ' still added, but empty.
        If oList.GetSymbols(atSymbols, nNumSymbols, bAnalyzedOnly) Then
            For n As Integer = 0 To nNumSymbols - 1
                oNewList.AddSymbol(atSymbols(n))
            Next
        End If
        oFolder.Lists.Add(oNewList)
        ' The database is always saved before the new ID is handed back.
        Save()
        sNewListId = oNewList.ListID
        Return True
    End Function

    Private ReadOnly Property BackupPath() As String
        Get
            Return msPath & ".bak"
        End Get
    End Property

    Public Function OmniScanBackupExists(ByVal bUserLists As Boolean) As Boolean
        Return File.Exists(BackupPath)
    End Function

    Public Sub RestoreFromBackup(ByVal bUserLists As Boolean, ByVal bOmniScans As Boolean, ByVal bAsk As Boolean, ByVal bReload As Boolean, ByVal bSilent As Boolean, ByVal bDeleteBackup As Boolean)
        If Not OmniScanBackupExists(bUserLists) Then Exit Sub
        ' The connection is closed first so the file can be overwritten.
        moDB.Close()
        File.Copy(BackupPath, msPath, True)
        If bDeleteBackup Then File.Delete(BackupPath)
        ' Without bReload, Folders keeps the data from before the restore.
        If bReload Then Load()
    End Sub

    ' The OmniVest lists (folder "OmniVest"), one a brokerage account, made again from goOmniVestManager.
    Public Sub LoadOmniVest(ByVal oAccounts As COmniVestAccountsManager)
        ' Nothing falls back to goOmniVestManager; when both are Nothing, nothing changes.
        If oAccounts Is Nothing Then oAccounts = goOmniVestManager
        If oAccounts Is Nothing Then Exit Sub
        Dim oFolder As CSymbolListFolder = FindFolderByID(Nothing, "OmniVest")
        ' The folder has the fixed ID "OmniVest", so later calls reuse it. Clearing its lists each
        ' time makes accounts that are gone disappear.
        If oFolder Is Nothing Then oFolder = Folders.AddFolder(New CSymbolListFolder("OmniVest") With {.FolderID = "OmniVest"})
        oFolder.Lists.Clear()
        For Each kv As KeyValuePair(Of String, List(Of TypeSymbol)) In oAccounts.Accounts
            ' Each account list is marked analyzed immediately, since it holds its symbols
            ' directly.
            Dim oList As New CSymbolList(kv.Key, oFolder.FolderID) With {.ListType = IOmniScansList.enuListType.enuOmniVest, .IsAnalyzed = True}
            kv.Value.ForEach(AddressOf oList.AddSymbol)
            oFolder.Lists.Add(oList)
        Next
        Save()
    End Sub

    ' A filter on the analyzed lists of the kinds asked: "[ListID] IN (...)".
    Private Function AnalyzedListsSQL(ByVal anTypes() As IOmniScansList.enuListType) As String
        ' Takes only analyzed lists of the given kinds, with each ID quoted through SQLFixup. IDs
        ' "a1" and "b2" give "[ListID] IN ('a1','b2')"; with no match the result is "".
        Dim asIDs As IEnumerable(Of String) = GetLists(True, "").Cast(Of CSymbolList).Where(Function(l) anTypes.Contains(l.ListType)).Select(Function(l) "'" & SQLFixup(l.ListID) & "'")
        Return If(asIDs.Any, "[ListID] IN (" & String.Join(",", asIDs) & ")", "")
    End Function

    Public Function GetScanListsAnalyzedSQL(ByVal dbProfile As dao.Database) As String
        ' Scan kinds here are system, custom and industry-group lists.
        Return AnalyzedListsSQL({IOmniScansList.enuListType.enuSystemList, IOmniScansList.enuListType.enuCustomList, IOmniScansList.enuListType.enuIndustryGroupList})
    End Function

    Public Function GetStaticListsAnalyzedSQL() As String
        Return AnalyzedListsSQL({IOmniScansList.enuListType.enuStaticSymbolList})
    End Function

    Public Function GetCustomGroupsAnalyzedSQL() As String
        Return AnalyzedListsSQL({IOmniScansList.enuListType.enuCustomGroup})
    End Function

    Public Function GetPositionsListsAnalyzedSQL() As String
        Return AnalyzedListsSQL({IOmniScansList.enuListType.enuOmniVest})
    End Function

    Public ReadOnly Property ETFDataReady() As Boolean
        Get
            ' False whenever goFundamentalScans is not set.
            Return goFundamentalScans IsNot Nothing AndAlso goFundamentalScans.ETFDataReady
        End Get
    End Property

End Class
