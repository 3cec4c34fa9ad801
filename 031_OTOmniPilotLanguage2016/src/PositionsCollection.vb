' Keeps a lookup of position objects keyed by symbol and country, and lets callers ask how many
' there are, whether one exists, fetch one, or iterate over all of them. Each key is built by the
' private Key helper, so Add, Contains and GetPositionObject all agree on the key format. The only
' way to add entries is the Friend Add method, so outside callers get a read-only view. Every
' public member wraps its work in the same filtered Try, which logs a failure and then returns the
' type's default value.
Imports Editor
Imports DrasaDex

''' <summary>
''' Implements IEnumerable so a For Each over an instance yields the stored PositionObject values
''' directly, not key/value pairs.
''' </summary>
Public Class PositionsCollection

#Region "Enumerators"

    Implements System.Collections.IEnumerable

#End Region

    ''' <summary>
    ''' Shared by every Editor.CProperty attribute in the class as its category argument; marked
    ''' non-CLS-compliant because CLS identifiers may not begin with an underscore.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Const _CATEGORY As String = "Positions Collection"
    ''' <summary>
    ''' Passed as the last argument of each CProperty attribute in this class.
    ''' </summary>
    Private Const _NAMESPACE As String = "Broker.Positions"

#Region "Local Variables"

    ''' <summary>
    ''' Maps "symbol;country" strings made by Key to PositionObject instances, kept in key order by
    ''' a case-insensitive comparer.
    ''' </summary>
    Private mcolPositions As SortedList

#End Region

#Region "LIBRARY MANAGEMENT"

    Public Sub New()
        Call MyBase.New()

        ' The case-insensitive comparer makes "aapl;us" and "AAPL;US" the same key, for lookups
        ' and for the duplicate check in Add alike.
        mcolPositions = New SortedList(New System.Collections.CaseInsensitiveComparer)

    End Sub

#End Region

#Region "FUNCTIONS & PROCEDURES"

#End Region

#Region "PROPERTIES"

    <Editor.COTLanguageFunctions()> _
        <Editor.CProperty("Count", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property Count() As Integer
        Get
            ' *****************************************************************
            ' Returns number of positions currently managed
            '
            ' 27 Oct 2006   Created
            ' *****************************************************************

            Const sPROCEDURE As String = "PropGet Count"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "Count"
            Dim sNativeExceptionInfo As String = String.Empty

            ' If FilterNativeException accepts the exception, LogError records it and the Get ends
            ' without a Return, so the caller gets 0; if the filter rejects it, the exception
            ' propagates.
            Try

                ' One entry per distinct key, so this counts symbol/country pairs, not lots or
                ' quantities.
                Return mcolPositions.Count

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Being Default, this lets callers write positions("AAPL", "US") to get a Boolean; it
    ''' overloads the SymbolObject form below.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
        <Editor.CProperty("Contains", "", _CATEGORY, "Symbol, Country", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Default Public ReadOnly Property Contains(ByVal sSymbol As String, ByVal sCountry As String) As Boolean
        Get
            ' *****************************************************************
            ' Returns if the position is present
            ' *****************************************************************

            Const sPROCEDURE As String = "PropGet Exists"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "Contains"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                ' Nothing is turned into an empty string, so Contains(Nothing, "US") looks up the
                ' key ";US".
                If sSymbol Is Nothing Then sSymbol = ""
                If sCountry Is Nothing Then sCountry = ""

                ' For symbol "AAPL" and country "us" the key is "AAPL;us", which matches an entry
                ' added as "aapl;US" because of the comparer.
                Return mcolPositions.ContainsKey(Key(sSymbol, sCountry))

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
        <Editor.CProperty("Contains", "", _CATEGORY, "SymbolObject", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Default Public ReadOnly Property Contains(ByVal oSymbol As SymbolObject) As Boolean
        Get
            ' *****************************************************************
            ' Returns if the PortfolioMAnagerIf.PositionObject.position is present
            ' *****************************************************************

            Const sPROCEDURE As String = "PropGet Exists"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "Contains"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                ' A missing symbol object answers False without touching the list.
                If oSymbol Is Nothing Then Return False

                ' Uses the same Key helper as Add, so a SymbolObject and a PositionObject with
                ' matching Symbol and Country resolve to the same entry.
                Return mcolPositions.ContainsKey(Key(oSymbol.Symbol, oSymbol.Country))

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
                  <Editor.CProperty("GetPositionObject", "", _CATEGORY, "SymbolObject", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public Function GetPositionObject(ByVal oSymbol As SymbolObject) As PositionObject
        ' *******************************************************************
        ' Returns the PortfolioMAnagerIf.PositionObject.position associated
        ' with a symbol object
        ' *******************************************************************

        Const sPROCEDURE As String = "GetPositionObject"
        'SERVICE:COT9000
        '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "GetPositionObject"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' A Nothing argument returns Nothing, the same result as a symbol that is not held.
            If oSymbol Is Nothing Then Return Nothing

            ' SortedList.Item returns Nothing for an absent key instead of throwing, so callers
            ' must test the result before use.
            Return mcolPositions.Item(Key(oSymbol.Symbol, oSymbol.Country))

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

            Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    <Editor.COTLanguageFunctions()> _
        <Editor.CProperty("GetPositionObject", "", _CATEGORY, "Symbol, Country", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public Function GetPositionObject(ByVal sSymbol As String, ByVal sCountry As String) As PositionObject
        ' ************************************************************
        ' Returns a PortfolioMAnagerIf.PositionObject.position by
        ' symbol and country
        ' ************************************************************

        Const sPROCEDURE As String = "GetPositionObject"
        'SERVICE:COT9000
        '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "GetPositionObject"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' No null check is needed for the key: the & operator treats Nothing as an empty
            ' string, so a Nothing symbol with country "US" looks up ";US".
            Return mcolPositions.Item(Key(sSymbol, sCountry))

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

            Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator _
    Implements System.Collections.IEnumerable.GetEnumerator
        ' *************************************************************************************************
        ' Exposes the Enumerator object of the internal collection
        ' *************************************************************************************************

        Const sPROCEDURE As String = "GetEnumerator"
        'SERVICE:COT9000
        '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "GetEnumerator"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' Enumerates only the values, in key order; adding a position while a caller is still
            ' iterating makes the enumerator throw on its next step.
            Return mcolPositions.Values.GetEnumerator()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

            Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ''' <summary>
    ''' Joins the two parts with a semicolon, so "IBM" and "US" become "IBM;US"; every lookup and
    ''' insert goes through here so the formats cannot drift apart.
    ''' </summary>
    Private Function Key(ByVal sSymbol As String, ByVal sCountry As String) As String
        ' ******************************************************
        ' Key generator
        '
        ' 02 Nov 2006   Unifies Key creation (was faulty)
        ' ******************************************************

        Return sSymbol & ";" & sCountry

    End Function

#End Region

#Region "EVENTS MANAGEMENT"

#End Region

#Region "PRIVATE/FRIEND WRAPPERS"

    ''' <summary>
    ''' Has no Try block, so a second position with the same symbol and country (compared
    ''' case-insensitively) raises SortedList's ArgumentException to the caller, and a Nothing
    ''' position fails when its Symbol is read.
    ''' </summary>
    Friend Sub Add(ByVal oPosition As PositionObject)
        ' **************************************************************
        ' Adds a new PortfolioMAnagerIf.PositionObject.position to the collection
        '
        ' 27 Oct 2006   fixed bug against using latest values from
        '               tracks rather than consolidated ones
        '               Adjusted against PortfolioContainer changes
        ' 02 Nov 2006   Fixed key duplication problem
        ' **************************************************************

        mcolPositions.Add(Key(oPosition.Symbol, oPosition.Country), oPosition)

    End Sub

#End Region

End Class
