Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' The folders and symbol lists of the lists database (goSymbolListManager): loaded from and saved to its tables
' Folders, Lists and ListSymbols.
Public Class CSymbolListManager

    Private ReadOnly moDB As CADOConnection
    Public ReadOnly Folders As New CSymbolListFolderCollection

    Public Sub New(ByVal sListsDatabase As String)
        moDB = New CADOConnection("Data Source=" & sListsDatabase)
        If Not moDB.TableExists("Lists") Then
            moDB.ExecuteNonQuery("CREATE TABLE [Folders] ([FolderID] TEXT(50), [FolderName] TEXT(255), [Position] LONG)")
            moDB.ExecuteNonQuery("CREATE TABLE [Lists] ([ListID] TEXT(50), [ListName] TEXT(255), [FolderID] TEXT(50), [ListType] SHORT, [BasedOn] TEXT(50), [SQLText] MEMO, [IsAnalyzed] BIT, [IsAlwaysAnalyzed] BIT, [LastEdited] DATETIME, [SortOrder] TEXT(255), [TopSymbolsCount] LONG, [Position] LONG)")
            moDB.ExecuteNonQuery("CREATE TABLE [ListSymbols] ([ListID] TEXT(50), [Symbol] TEXT(50), [Country] TEXT(50), [Exchange] TEXT(50), [Type] SHORT, [Position] LONG)")
        End If
        Load()
    End Sub

    Public Sub Load()
        Dim colLists As New Dictionary(Of String, CSymbolList)
        Folders.Clear()
        Dim rs As Common.DbDataReader = moDB.GetDataReader("SELECT * FROM [Folders] ORDER BY [Position]")
        Do While rs.Read
            Folders.AddFolder(New CSymbolListFolder(CStr(rs("FolderName"))) With {.FolderID = CStr(rs("FolderID"))})
        Loop
        rs.Close()
        rs = moDB.GetDataReader("SELECT * FROM [Lists] ORDER BY [Position]")
        Do While rs.Read
            Dim oFolder As CSymbolListFolder = FindFolderByID(Nothing, CStr(rs("FolderID")))
            If oFolder Is Nothing Then Continue Do
            Dim oList As New CSymbolList(CStr(rs("ListName")), oFolder.FolderID) With {
                .ListID = CStr(rs("ListID")), .ListType = CType(rs("ListType"), IOmniScansList.enuListType), .BasedOn = StringScreenForNull(rs, "BasedOn", ""),
                .SQLText = StringScreenForNull(rs, "SQLText", ""), .IsAnalyzed = CBool(rs("IsAnalyzed")), .IsAlwaysAnalyzed = CBool(rs("IsAlwaysAnalyzed")),
                .LastEdited = DateScreenForNull(rs, "LastEdited", Now), .SortOrder = StringScreenForNull(rs, "SortOrder", ""), .TopSymbolsCount = CInt(rs("TopSymbolsCount"))}
            oFolder.Lists.Add(oList)
            colLists(oList.ListID) = oList
        Loop
        rs.Close()
        rs = moDB.GetDataReader("SELECT * FROM [ListSymbols] ORDER BY [Position]")
        Do While rs.Read
            Dim oList As CSymbolList = Nothing
            If colLists.TryGetValue(CStr(rs("ListID")), oList) Then
                oList.AddSymbol(New TypeSymbol With {.sSymbol = CStr(rs("Symbol")), .sCountry = StringScreenForNull(rs, "Country", ""),
                                                     .sExchange = StringScreenForNull(rs, "Exchange", ""), .nType = CType(rs("Type"), enuSymbolType)})
            End If
        Loop
        rs.Close()
    End Sub

    Public Sub Save()
        Dim atSymbols() As TypeSymbol = Nothing
        Dim nNumSymbols As Integer
        Dim nPosition As Integer
        moDB.ExecuteNonQuery("DELETE FROM [ListSymbols]")
        moDB.ExecuteNonQuery("DELETE FROM [Lists]")
        moDB.ExecuteNonQuery("DELETE FROM [Folders]")
        For Each oFolder As CSymbolListFolder In Folders
            moDB.Execute("PARAMETERS pID Text, pName Text, pPosition Long; INSERT INTO [Folders] ([FolderID], [FolderName], [Position]) VALUES (pID, pName, pPosition)",
                         oFolder.FolderID, oFolder.FolderName, Folders.IndexOf(oFolder))
            For Each oList As CSymbolList In oFolder.Lists
                moDB.Execute("PARAMETERS pID Text, pName Text, pFolder Text, pType Short, pBasedOn Text, pSQL LongText, pAnalyzed Bit, pAlways Bit, pEdited DateTime, pSort Text, pTop Long, pPosition Long; " &
                             "INSERT INTO [Lists] ([ListID], [ListName], [FolderID], [ListType], [BasedOn], [SQLText], [IsAnalyzed], [IsAlwaysAnalyzed], [LastEdited], [SortOrder], [TopSymbolsCount], [Position]) " &
                             "VALUES (pID, pName, pFolder, pType, pBasedOn, pSQL, pAnalyzed, pAlways, pEdited, pSort, pTop, pPosition)",
                             oList.ListID, oList.ListName, oFolder.FolderID, CShort(oList.ListType), oList.BasedOn, oList.SQLText, oList.IsAnalyzed, oList.IsAlwaysAnalyzed,
                             oList.LastEdited, oList.SortOrder, oList.TopSymbolsCount, nPosition)
                nPosition += 1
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
        If oFolders Is Nothing Then oFolders = Folders
        Dim nIndex As Integer = oFolders.IndexOf(sFolderID)
        Return If(nIndex < 0, Nothing, oFolders.Item(nIndex))
    End Function

    Public Function FindListByID(ByVal oFolder As CSymbolListFolder, ByVal sListID As String) As CSymbolList
        For Each oList As CSymbolList In AllLists(oFolder)
            If oList.ListID = sListID Then Return oList
        Next
        Return Nothing
    End Function

    Public Function FindListByName(ByVal sListName As String) As CSymbolList
        For Each oList As CSymbolList In AllLists(Nothing)
            If String.Compare(oList.ListName, sListName, True) = 0 Then Return oList
        Next
        Return Nothing
    End Function

    ' The lists (the analyzed ones only, when asked) that are based on sBasedOn, or all when it is empty.
    Public Function GetLists(ByVal bAnalyzedOnly As Boolean, ByVal sBasedOn As String) As CSymbolListCollection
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
            If oFolder Is Nothing OrElse oEachFolder Is oFolder Then colLists.AddRange(oEachFolder.Lists.Cast(Of CSymbolList))
        Next
        Return colLists
    End Function

End Class
