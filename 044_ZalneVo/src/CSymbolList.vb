Option Explicit On

Imports System.IO
Imports System.Collections.Specialized
Imports DrasaDex
Imports OTUtility2016
Imports OTVBA2016

' A symbol list of a folder: a scan (its SQL over the symbols database) or a static list of symbols; the symbols
' it holds are its members (static lists) or those of its last analysis.
Public Class CSymbolList
    Implements IOmniScansList

    ''' <summary>
    ''' The symbols the list holds: the members of a static list, or what the last AnalyzeList run
    ''' produced for a scan. Only AddSymbol and ClearSymbols change it, and GetSymbols hands out an
    ''' array built by ToArray.
    ''' </summary>
    Private ReadOnly mcolSymbols As New List(Of TypeSymbol)
    ''' <summary>
    ''' Each new instance gets a GUID as 32 hex digits without hyphens ("N" format). Load and CopyTo
    ''' overwrite it. Other lists point to this value through their StartListIDs.
    ''' </summary>
    Public Property ListID As String = Guid.NewGuid.ToString("N")
    Public ListName As String
    Public FolderID As String
    ''' <summary>
    ''' The default is a static list, so a list built only through the constructor counts as static.
    ''' GetSymbols then returns its members whether or not IsAnalyzed is set.
    ''' </summary>
    Public ListType As IOmniScansList.enuListType = IOmniScansList.enuListType.enuStaticSymbolList
    Public Property BasedOn As String = ""
    Public SQLText As String = ""
    Public IsAnalyzed As Boolean
    Public IsAlwaysAnalyzed As Boolean
    Public LastEdited As Date = Now
    Public SortOrder As String = ""
    ''' <summary>
    ''' A count of 0 or less keeps every symbol. AnalyzeList applies the cut only when the list has
    ''' sort criteria.
    ''' </summary>
    Public TopSymbolsCount As Integer
    Public SortFormula As String = ""
    ''' <summary>
    ''' When set, ListFileName appends "_Dynamic", so the compiled scripts get separate files from
    ''' those of a list with the same ListID.
    ''' </summary>
    Public DynamicScanList As Boolean
    ''' <summary>
    ''' Each rule is either a technical formula, which TechnicalFormula joins and Compile compiles,
    ''' or fundamental SQL, which AnalyzeList adds to its WHERE clause. ContainsAnyField searches
    ''' both the text and the FieldName.
    ''' </summary>
    Public ReadOnly CriteriaRules As New List(Of CCriteriaRule)
    ''' <summary>
    ''' IDs of the lists a scan starts from. StartLists resolves them through goSymbolListManager
    ''' and leaves out IDs that no longer resolve.
    ''' </summary>
    Public ReadOnly StartListIDs As New List(Of String)

    Public Sub New(ByVal sListName As String, ByVal sFolderID As String)
        ListName = sListName
        FolderID = sFolderID
    End Sub

    Public ReadOnly Property IsStatic() As Boolean
        Get
            Return ListType = IOmniScansList.enuListType.enuStaticSymbolList
        End Get
    End Property

    Public ReadOnly Property IsCustomGroup() As Boolean
        Get
            Return ListType = IOmniScansList.enuListType.enuCustomGroup
        End Get
    End Property

    Public ReadOnly Property IsOmniVest() As Boolean
        Get
            Return ListType = IOmniScansList.enuListType.enuOmniVest
        End Get
    End Property

    Public ReadOnly Property HasSortCriteria() As Boolean
        Get
            ' Any non-empty SortOrder counts. AnalyzeList sorts ascending only when the value
            ' starts with "A" (any case), and descending for every other value.
            Return SortOrder <> ""
        End Get
    End Property

    ' The scan's SQL limited to the symbols that still trade.
    Public ReadOnly Property SQLTextActive() As String
        Get
            ' An empty SQLText returns "" rather than "() AND ...", which would be invalid SQL.
            If SQLText = "" Then Return ""
            ' The parentheses keep an OR inside SQLText from escaping the status test: "A OR B"
            ' becomes "(A OR B) AND [Status] = 'A'".
            Return "(" & SQLText & ") AND [Status] = 'A'"
        End Get
    End Property

    ' The lists whose symbols a scan starts from.
    Public ReadOnly Property StartLists() As List(Of CSymbolList)
        Get
            Dim colLists As New List(Of CSymbolList)
            ' With no manager yet, the result is an empty list.
            If goSymbolListManager Is Nothing Then Return colLists
            For Each sID As String In StartListIDs
                Dim oList As CSymbolList = goSymbolListManager.FindListByID(Nothing, sID)
                If oList IsNot Nothing Then colLists.Add(oList)
            Next
            Return colLists
        End Get
    End Property

    ' True when a scan that starts from this list is analyzed.
    Public ReadOnly Property IsAnyChildAnalyzed() As Boolean
        Get
            If goSymbolListManager Is Nothing Then Return False
            ' Looks only at analyzed lists, in every folder. This list counts when its ID appears
            ' in another list's StartListIDs.
            For Each oList As CSymbolList In goSymbolListManager.GetLists(True, "")
                If oList.StartListIDs.Contains(ListID) Then Return True
            Next
            Return False
        End Get
    End Property

    ' The path (without extension) of the scan's compiled formulas: "_1" the criteria, "_Sort_1" the sort value.
    Public Function ListFileName() As String
        ' With ListID "abc" and DynamicScanList set, the result is "<app>\VBA\Scans\abc_Dynamic",
        ' so Compile writes "abc_Dynamic_1.txt" and "abc_Dynamic_Sort_1.txt".
        Return AppPath() & "\VBA\Scans\" & ListID & If(DynamicScanList, "_Dynamic", "")
    End Function

    Public Function TechnicalFormula() As String
        ' Each technical rule is put in parentheses and the rules are joined with AndAlso, so a
        ' symbol must pass all of them. The rules "C > O" and "V > 1000" give "(C > O) AndAlso (V
        ' > 1000)". With no technical rules the result is "".
        Return String.Join(" AndAlso ", CriteriaRules.Where(Function(r) r.RuleType = enuCriteriaRuleType.enuTechnicalFormula).Select(Function(r) "(" & r.RuleText & ")"))
    End Function

    ' Writes the technical criteria and the sort formula to their scripts and compiles them; sErrors tells what failed.
    Public Function Compile(ByRef sErrors As String) As Boolean
        sErrors = ""
        ' Directory.CreateDirectory does nothing when the folder already exists, so this is safe
        ' to repeat on each compile.
        Directory.CreateDirectory(AppPath() & "\VBA\Scans")
        If TechnicalFormula() <> "" Then
            File.WriteAllText(ListFileName() & "_1.txt", TechnicalFormula)
            ' The CompileError of a CVBAFuncBool built on the script path becomes the result,
            ' where "" means success.
            sErrors = New CVBAFuncBool(ListFileName() & "_1").CompileError
        End If
        ' The sort script is compiled only after the criteria compiled without error, so sErrors
        ' holds the first failure only.
        If sErrors = "" AndAlso HasSortCriteria Then
            File.WriteAllText(ListFileName() & "_Sort_1.txt", SortFormula)
            sErrors = New CVBAFuncFloat(ListFileName() & "_Sort_1").CompileError
        End If
        Return sErrors = ""
    End Function

    Public Function ContainsAnyField(ByVal colFields As StringCollection) As Boolean
        For Each sField As String In colFields
            ' This is a plain substring test, so a field whose name is part of a longer word in
            ' the SQL also matches.
            If SQLText.IndexOf(sField, StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
            ' A rule matches when its text contains the field or its FieldName equals the field
            ' ignoring case.
            If CriteriaRules.Any(Function(r) r.RuleText.IndexOf(sField, StringComparison.OrdinalIgnoreCase) >= 0 OrElse String.Compare(r.FieldName, sField, True) = 0) Then Return True
        Next
        Return False
    End Function

    Public Sub AddSymbol(ByVal tSymbol As TypeSymbol)
        mcolSymbols.Add(tSymbol)
    End Sub

    Public Sub ClearSymbols()
        mcolSymbols.Clear()
    End Sub

    ' The list's symbols; a scan that has not been analyzed has none when bAnalyzedOnly.
    Public Function GetSymbols(ByRef atSymbols() As TypeSymbol, ByRef nNumSymbols As Integer, ByVal bAnalyzedOnly As Boolean) As Boolean
        ' Static lists always return their members. A scan that has not been analyzed returns an
        ' empty array and False when bAnalyzedOnly is set; AnalyzeList uses that False to skip
        ' such start lists.
        If bAnalyzedOnly AndAlso Not IsStatic AndAlso Not IsAnalyzed Then
            nNumSymbols = 0
            atSymbols = New TypeSymbol() {}
            Return False
        End If
        ' The array comes from ToArray, so a caller changing its elements does not change
        ' mcolSymbols.
        atSymbols = mcolSymbols.ToArray()
        nNumSymbols = atSymbols.Length
        Return True
    End Function

    Public Function GetSymbolsUsedInVb60(ByRef atSymbols() As tSymbol, ByRef nNumSymbols As Integer) As Boolean
        nNumSymbols = mcolSymbols.Count
        ' Only the symbol, country, exchange, type (nType becomes nSymbolType), sector, group and
        ' sub-group fields are carried into each tSymbol.
        atSymbols = mcolSymbols.Select(Function(t) New tSymbol With {.sSymbol = t.sSymbol, .sCountry = t.sCountry, .sExchange = t.sExchange, .nSymbolType = t.nType,
                                                                      .sSector = t.sSector, .sGroup = t.sGroup, .sSubGroup = t.sSubGroup}).ToArray
        Return True
    End Function

    ''' <summary>
    ''' Copies everything but ListName, FolderID and DynamicScanList, which the target keeps. Rules
    ''' are rebuilt as new CCriteriaRule objects, so edits to the copy's rules do not reach this
    ''' list.
    ''' </summary>
    Public Sub CopyTo(ByVal oList As CSymbolList, ByVal bAnalyzedOnly As Boolean)
        oList.ListID = ListID
        oList.ListType = ListType
        oList.BasedOn = BasedOn
        oList.SQLText = SQLText
        oList.IsAnalyzed = IsAnalyzed
        oList.IsAlwaysAnalyzed = IsAlwaysAnalyzed
        oList.LastEdited = LastEdited
        oList.SortOrder = SortOrder
        oList.TopSymbolsCount = TopSymbolsCount
        oList.SortFormula = SortFormula
        oList.CriteriaRules.Clear()
        oList.CriteriaRules.AddRange(CriteriaRules.Select(Function(r) New CCriteriaRule(r.RuleText, r.FieldName, r.RuleType)))
        oList.StartListIDs.Clear()
        oList.StartListIDs.AddRange(StartListIDs)
        oList.ClearSymbols()
        ' Follows the same rule as GetSymbols: with bAnalyzedOnly, a scan not yet analyzed leaves
        ' the copy with settings but no symbols.
        If bAnalyzedOnly AndAlso Not IsStatic AndAlso Not IsAnalyzed Then Exit Sub
        For Each tSymbol As TypeSymbol In mcolSymbols
            oList.AddSymbol(tSymbol)
        Next
    End Sub

    ''' <summary>
    ''' The interface's Name maps to ListName.
    ''' </summary>
    Private Property IOmniScansList_Name() As String Implements IOmniScansList.Name
        Get
            Return ListName
        End Get
        Set(ByVal Value As String)
            ListName = Value
        End Set
    End Property

    ''' <summary>
    ''' The interface's Id maps to ListID.
    ''' </summary>
    Private Property IOmniScansList_Id() As String Implements IOmniScansList.Id
        Get
            Return ListID
        End Get
        Set(ByVal Value As String)
            ListID = Value
        End Set
    End Property

    ''' <summary>
    ''' The interface's Script is the SQLText only; it does not include the criteria rules or the
    ''' sort formula.
    ''' </summary>
    Private Property IOmniScansList_Script() As String Implements IOmniScansList.Script
        Get
            Return SQLText
        End Get
        Set(ByVal Value As String)
            SQLText = Value
        End Set
    End Property

    Private Property IOmniScansList_IsAlwaysAnalyzed() As Boolean Implements IOmniScansList.IsAlwaysAnalyzed
        Get
            Return IsAlwaysAnalyzed
        End Get
        Set(ByVal Value As Boolean)
            IsAlwaysAnalyzed = Value
        End Set
    End Property

    ''' <summary>
    ''' The interface's ListType maps to ListType.
    ''' </summary>
    Private Property IOmniScansList_ListType() As IOmniScansList.enuListType Implements IOmniScansList.ListType
        Get
            Return ListType
        End Get
        Set(ByVal Value As IOmniScansList.enuListType)
            ListType = Value
        End Set
    End Property

End Class

''' <summary>
''' An untyped CollectionBase store: Add takes only CSymbolList, and Item casts each element back to
''' it.
''' </summary>
Public Class CSymbolListCollection
    Inherits CollectionBase

    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As CSymbolList
        Get
            Return DirectCast(List(nIndex), CSymbolList)
        End Get
    End Property

    Public Function Add(ByVal oList As CSymbolList) As CSymbolList
        List.Add(oList)
        ' Returns the same object that was passed in.
        Return oList
    End Function

    Public Sub Remove(ByVal oList As CSymbolList)
        ' CollectionBase finds the item by Equals, which for this class is reference identity, and
        ' throws ArgumentException when the item is absent.
        List.Remove(oList)
    End Sub

End Class

' A folder of symbol lists.
Public Class CSymbolListFolder

    ''' <summary>
    ''' A new GUID for each folder. Load and CopyTo overwrite it.
    ''' </summary>
    Public FolderID As String = Guid.NewGuid.ToString("N")
    Public FolderName As String
    Public ReadOnly Lists As New CSymbolListCollection

    Public Sub New(ByVal sFolderName As String)
        FolderName = sFolderName
    End Sub

    Public ReadOnly Property IsAnalyzed() As Boolean
        Get
            For Each oList As CSymbolList In Lists
                If oList.IsAnalyzed Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The target keeps its FolderName but has its lists replaced. With bAnalyzedOnly, scans that
    ''' are not analyzed are left out entirely, while static lists are always copied.
    ''' </summary>
    Public Sub CopyTo(ByVal oFolder As CSymbolListFolder, ByVal bAnalyzedOnly As Boolean)
        oFolder.FolderID = FolderID
        oFolder.Lists.Clear()
        For Each oList As CSymbolList In Lists
            If bAnalyzedOnly AndAlso Not oList.IsAnalyzed AndAlso Not oList.IsStatic Then Continue For
            ' The copy first gets the target's FolderID, which was just set to this folder's ID.
            ' CopyTo then sets its ListID to the source's.
            Dim oNewList As New CSymbolList(oList.ListName, oFolder.FolderID)
            oList.CopyTo(oNewList, bAnalyzedOnly)
            oFolder.Lists.Add(oNewList)
        Next
    End Sub

End Class
