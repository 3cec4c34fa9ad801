' CSymbol presents one market symbol as a single record assembled from several DAO tables: the
' profile database's focus list and confirm list, the symbols-database table chosen by symbol
' type, the Commodities row joined to futures and forex rows by their Commodity value, and the
' RPaths row joined by the source index. SetSymbolInternal is the hub. It closes whatever was
' open, seeks the focus list, and resolves the type from a preset SymType, from the focus list, or
' by trying every known type through FindSymbol. It then opens and seeks the other tables and
' caches frequently used values through SetCommonFields. Reads go through GetField and GetDBField,
' which look up pipe-wrapped upper-case names in each store's field list in a fixed precedence,
' while SetField writes a value to every store that lists the field. Callers changing several
' fields can bracket them with BeginUpdate and EndUpdate; the mbEditing flag then makes the
' individual setters skip their own Edit and Update calls.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVBA2016
Imports OTGateway2016

Imports System.Runtime.InteropServices

''' <summary>
''' This was originally developed as a wrapper around the Symbols32 database
''' CSymbol generalizes symbol presentation to hide differences between the
''' various types of symbols. For instance, whether or not a symbol is an
''' issue ID for a particular commodity in the Commodities table is hidden
''' below a common interface as a Commodity field. In fact, Commodity retrieval
''' and initialization is done here as well.
''' </summary>
''' <remarks>
''' There should be NO remaining code in TelviVel which gets fields directly
''' from the Symbols32 database (and related supplementary tables). And all
''' opening and closing of these databases should be transparent to the user.
''' CSymbol should place no assumptions on which symbols are opened first,
''' how symbols should be manipulated, or whether or not an existing symbol
''' is required.
''' </remarks>
<ComClass("A1B806E1-A14E-42AF-9B23-3921DA9D8A16", "F53CC214-69FE-441D-B590-74CADC88DEE6")>
Partial Public Class CSymbol
    Implements INSSymbol, IDisposable

    ''' <summary>
    ''' Table recordset over the symbols-database table named by msTable, indexed on SymbolKey and
    ''' positioned on this symbol by SetInDatabaseFlag; SetDBField, GetDBField and the joined and
    ''' paths seeks all depend on its current row.
    ''' </summary>
    Private mrsDatabase As dao.Recordset
    ''' <summary>
    ''' Commodities recordset, opened only for futures and forex symbols and positioned by the
    ''' Commodity value of the current mrsDatabase row, so it is meaningful only while mbInDatabase
    ''' is True.
    ''' </summary>
    Private mrsJoined As dao.Recordset
    ''' <summary>
    ''' Confirm list table from the profile database; SetSymbolInternal opens it next to the focus
    ''' list, but its membership flag is set True only by the four-part seek in
    ''' INSSymbol_Initialize.
    ''' </summary>
    Private mrsConfirmList As dao.Recordset

    ''' <summary>
    ''' Focus list table from the profile database, indexed on SymbolKey; when the symbol is in it,
    ''' its value for a field wins in GetField, and its type column overrides any preset symbol
    ''' type.
    ''' </summary>
    Private mrsFocusList As dao.Recordset
    ''' <summary>
    ''' RPaths recordset indexed on SourceKey and sought with the source value of the database row;
    ''' SetDataSource uses it without opening it, so SetInPathsFlag must have opened it first.
    ''' </summary>
    Private mrsPaths As dao.Recordset

    ''' <summary>
    ''' Symbol text as opened; SetSymbolInternal keeps it empty until the type and table are known,
    ''' because the flag setters return early on an empty symbol.
    ''' </summary>
    Private msSymbol As String, msDisplaySymbol As String
    ''' <summary>
    ''' Chosen by GetSymTable from the resolved type; SetInDatabaseFlag opens this table only when
    ''' mrsDatabase is Nothing, so it has to be set before the first flag pass.
    ''' </summary>
    Private msTable As String ' name of source table (AllSpreads, Stocks...)

    ''' <summary>
    ''' Membership flags, one per store, each taken from NoMatch after a Seek; CloseRecordsets
    ''' clears them all, and every read and write helper checks the matching flag before touching
    ''' its recordset.
    ''' </summary>
    Private mbInFocusList As Boolean
    Private mbInDatabase As Boolean
    Private mbInJoined As Boolean
    Private mbInConfirmList As Boolean
    Private mbInPaths As Boolean

    ''' <summary>
    ''' True when the profile database was available and the focus and confirm lists were opened by
    ''' the last SetSymbolInternal; it guards the focus list seek there and the confirm list seek in
    ''' INSSymbol_Initialize.
    ''' </summary>
    Private mbFocusListOpen As Boolean

    ' Frequently accessed fields:
    Private msName As String
    ''' <summary>
    ''' Cached country, filled by SetCommonFields with the trade period manager's default when
    ''' blank, and also written through the ByRef arguments of LookupDBSymbol during the focus-list
    ''' repair rule.
    ''' </summary>
    Private msCountry As String
    Private msExchange As String
    Private msMainExchange As String
    Private msCommodity As String
    Private msExchangeAll As String
    Private msBrokerRoute As String

    ''' <summary>
    ''' Type plus a one-shot flag: the SymType setter raises mbTypeSet, and the next
    ''' SetSymbolInternal keeps the preset type and clears the flag, while without it the type is
    ''' reset to invalid and rediscovered.
    ''' </summary>
    Private mnSymbolType As enuSymbolType, mbTypeSet As Boolean
    ''' <summary>
    ''' Values cached by SetCommonFields and SetCommonFieldsForex from the first store holding each
    ''' field, and returned by the INSSymbol properties without touching the tables again.
    ''' </summary>
    Private mdTickSize As Double
    Private mdMargin As Double
    Private mdPriceFactor As Double
    Private mdFirstNoticeDate As Date
    Private mdPip As Double
    Private mdSpread As Double
    Private mdCurrencyRate As Double
    Private mdLotSize As Double
    Private mfTypicalPrice As Single
    Private mdLeverage As Double
    Private mnCurrencyIndicator As enuGlobalCurrencyIndicator

    Private mdEarningsDate As Date
    Private mfConsensusEstimate As Single

    ''' <summary>
    ''' Field name lists from goSymbolMgr.RecordsetFields, one per store, captured when each
    ''' recordset opens; lookups search them for the upper-case field name wrapped in pipes, so a
    ''' name must match a whole entry.
    ''' </summary>
    Private msFocusListFields As String
    Private msDatabaseFields As String
    Private msJoinedFields As String
    Private msPathsFields As String
    Private msConfirmListFields As String

    ''' <summary>
    ''' True between BeginUpdate and EndUpdate; while set, SetField, SetDBField, SetConfirmField and
    ''' CopyFields leave Edit and Update to the batch methods.
    ''' </summary>
    Private mbEditing As Boolean

    ''' <summary>
    ''' Caller label passed to SetSymbolInternal and exposed through Client; the shown code only
    ''' stores it.
    ''' </summary>
    Private msClient As String

    ''' <summary>
    ''' Closes every recordset this instance holds and clears all membership flags, but keeps
    ''' msSymbol, msTable and the cached values, which is what lets ReQuery and AcquireFocusList
    ''' reopen the same symbol afterwards.
    ''' </summary>
    Private Sub CloseRecordsets()
        If Not (mrsFocusList Is Nothing) Then
            mrsFocusList.Close()
            mrsFocusList = Nothing
            ' Pairs with AddSymbolObjectReference in SetSymbolInternal, which registers the
            ' instance just before opening the focus list, so the reference is dropped only when
            ' that list was actually open.
            goSymbolMgr.RemoveSymbolObjectReference(Me)
        End If
        If Not (mrsConfirmList Is Nothing) Then
            mrsConfirmList.Close()
            mrsConfirmList = Nothing
        End If
        If Not (mrsDatabase Is Nothing) Then
            mrsDatabase.Close()
            mrsDatabase = Nothing
        End If
        If Not (mrsJoined Is Nothing) Then
            mrsJoined.Close()
            mrsJoined = Nothing
        End If
        If Not (mrsPaths Is Nothing) Then
            mrsPaths.Close()
            mrsPaths = Nothing
        End If
        mbInFocusList = False
        mbInConfirmList = False
        mbInDatabase = False
        mbInJoined = False
        mbInPaths = False
    End Sub

    ''' <summary>
    ''' Releases the recordsets. The catch clause, repeated throughout the class, handles only
    ''' exceptions that modOTError.FilterNativeException accepts; anything the filter rejects
    ''' propagates to the caller.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            CloseRecordsets()

            GC.SuppressFinalize(Me)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the instance to an empty state: recordsets closed, symbol blank, type invalid with
    ''' no pending preset, and no batch open. Cached values such as name, country and margin are
    ''' left as they were.
    ''' </summary>
    Public Sub Reset()

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            CloseRecordsets()

            msSymbol = ""
            msDisplaySymbol = String.Empty

            mnSymbolType = enuSymbolType.enuSymbolTypeInvalid
            mbTypeSet = False

            mbEditing = False

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the name from the database or joined table only, skipping the focus list;
    ''' INSSymbol.Name instead returns the value cached at open time, which came from the focus list
    ''' first.
    ''' </summary>
    Public Function Name() As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            Name = GetDBFieldString("name")

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' A blank or whitespace-only format is reported as a question mark, and a field missing from
    ''' every list also yields the blank default and therefore the question mark.
    ''' </summary>
    Public Function Format() As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            Dim sFormat As String

            sFormat = GetDBFieldString("format")
            If Trim(sFormat) = "" Then sFormat = "?"
            Format = sFormat

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' The Path field goes through the special branch of GetDBField that reads only RPaths and may
    ''' prefix the symbol directory.
    ''' </summary>
    Public Function PathName() As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            PathName = GetDBFieldString("Path")

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the source column of the database row; this index is the key SetInPathsFlag uses to
    ''' locate the RPaths row.
    ''' </summary>
    Public Function PathIndex() As Short

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            PathIndex = GetDBFieldShort("source")

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Uses the Symbol, Country and Exchange properties, so a blank country or exchange is replaced
    ''' by the trade period manager's defaults; the time zone is passed as invalid.
    ''' </summary>
    Public Function TPObject(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            TPObject = goTradePeriodMgr.GetReference(Symbol, Country, Exchange, nPeriodicity, nCompression, enuNSTimeZone.enuTZInvalid, Nothing)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Tries every type in manSymbolTypes in order and reports the first under which the symbol is
    ''' found, returning country, exchange, type and name through the ByRef arguments. With
    ''' bSymbolsDBOnly it only opens and seeks the type's table in the symbols database; otherwise
    ''' it runs the full SetSymbolInternal per type. The instance is left opened on the symbol,
    ''' which is why SetSymbolInternal calls it on a scratch CSymbol.
    ''' </summary>
    Public Function LookupDBSymbol(ByVal sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nSymbolType As enuSymbolType, ByRef sName As String, ByVal bSymbolsDBOnly As Boolean) As Boolean
        Dim i As Integer

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            LookupDBSymbol = False
            For i = 0 To mnNumSymbolTypes - 1
                SymType = manSymbolTypes(i)
                If bSymbolsDBOnly Then
                    ' Dropped so SetInDatabaseFlag opens the table for this iteration's type
                    ' instead of reseeking the previous type's table.
                    mrsDatabase = Nothing
                    msTable = GetSymTable(sSymbol, manSymbolTypes(i))
                    msSymbol = sSymbol
                    ' Runs before msCountry and msExchange are read so GetDBFieldString sees the
                    ' fresh in-database flag; on a miss both reads return blanks.
                    SetInDatabaseFlag()
                    msCountry = GetDBFieldString("Country")
                    msExchange = GetDBFieldString("ExchangeName")
                Else
                    SetSymbolInternal(sSymbol, "CSymbol.LookupDBSymbol")
                End If
                ' In database-only mode focus list membership is ignored, since the focus list was
                ' never sought for this type.
                If InDatabase Or (Not bSymbolsDBOnly And InFocusList) Then
                    If manSymbolTypes(i) = enuSymbolType.enuSymbolTypeFuture Or manSymbolTypes(i) = enuSymbolType.enuSymbolTypeForex Then
                        ' Futures and forex share the Futures table, so the row's FutureSubType
                        ' value is reported as the type instead of the type being scanned.
                        nSymbolType = GetDBFieldShort("FutureSubType")
                    Else
                        nSymbolType = SymType
                    End If
                    ' Country and Exchange fall back to the trade period manager's defaults when
                    ' the cached value is blank.
                    sCountry = Me.Country
                    sExchange = Me.Exchange
                    sName = Name()
                    LookupDBSymbol = True
                    Exit Function
                End If
            Next

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Starts from Reset so SetSymbol's same-symbol shortcut cannot skip the reopen, then presets
    ''' the type so SetSymbolInternal does not scan all types. The country and exchange in
    ''' tSymbolInfo are not used here.
    ''' </summary>
    Public Sub Initialize(ByRef tSymbolInfo As tSymbol, ByVal sClient As String)

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            Reset()

            SymType = tSymbolInfo.nSymbolType
            SetSymbol(tSymbolInfo.sSymbol, sClient)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Core open routine shared by every public entry point. It opens and seeks the focus and
    ''' confirm lists, resolves the type, opens and seeks the symbols, joined and paths tables,
    ''' applies a spread rule and a focus-list repair rule, and caches the common fields. An empty
    ''' symbol resets the instance; an unresolved type makes it return without caching anything.
    ''' </summary>
    Private Sub SetSymbolInternal(ByVal sSymbol As String, ByVal sClient As String)
        msClient = sClient
        ' An empty symbol is the request to clear the instance, so nothing is opened.
        If sSymbol = "" Then
            Reset()
            Exit Sub
        End If

        ' Everything from the previous symbol is closed first so no recordset stays positioned on
        ' the old row.
        CloseRecordsets()

        msSymbol = "" 'So SetInJoinedFlag works correctly
        msDisplaySymbol = String.Empty

        ' Without a profile database the symbol can still be opened from the symbols tables alone;
        ' the focus and confirm flags then stay False.
        If Not (goGlobals.gdbProfile Is Nothing) Then

            ' Registers with the symbol manager before opening the focus list; CloseRecordsets
            ' unregisters when it closes that list.
            goSymbolMgr.AddSymbolObjectReference(Me)


            mrsFocusList = goGlobals.gdbProfile.OpenRecordset("focuslist", dao.RecordsetTypeEnum.dbOpenTable)
            mrsFocusList.Index = "SymbolKey"

            mrsConfirmList = goGlobals.gdbProfile.OpenRecordset("confirmlist", dao.RecordsetTypeEnum.dbOpenTable)
            mrsConfirmList.Index = "SymbolKey"

            mbFocusListOpen = True
        Else
            mbFocusListOpen = False
        End If

        ' Consumes the one-shot preset from the SymType setter; without one the type has to be
        ' rediscovered below.
        If Not mbTypeSet Then
            mnSymbolType = enuSymbolType.enuSymbolTypeInvalid
        Else
            mbTypeSet = False
        End If

        If mbFocusListOpen Then
            ' Single-part seek on SymbolKey; a focus list entry overrides any preset type with its
            ' stored type column.
            mrsFocusList.Seek("=", sSymbol)
            mbInFocusList = Not mrsFocusList.NoMatch
            If mbInFocusList Then
                'Symbol is in the focus list - so set symbol type from there
                mnSymbolType = mrsFocusList.Fields("type").Value
            End If
        Else
            mbInFocusList = False
            mbInConfirmList = False
        End If

        ' FindSymbol calls this method again once per candidate type with the type preset, so
        ' those nested passes close and reopen the recordsets. msSymbol is filled for the call and
        ' cleared afterwards together with msTable, so the flag pass below starts from the
        ' resolved type.
        If mnSymbolType = enuSymbolType.enuSymbolTypeInvalid Then
            'Need to find out symbol type from some other source ...
            msSymbol = sSymbol
            FindSymbol(sSymbol)
            msSymbol = "" 'So SetInJoinedFlag works correctly
            msTable = ""
        End If

        'If still not defined, get out
        If mnSymbolType = enuSymbolType.enuSymbolTypeInvalid Then Exit Sub

        ' Field lists depend on the symbol type, so they are rebuilt only once the type is known.
        If mbFocusListOpen Then
            msFocusListFields = goSymbolMgr.RecordsetFields(mrsFocusList, mnSymbolType)
            msConfirmListFields = goSymbolMgr.RecordsetFields(mrsConfirmList, mnSymbolType)
        End If

        ' Table and symbol are set only now so the flag pass seeks the right table; if a nested
        ' pass left mrsDatabase open, SetInDatabaseFlag reuses it rather than reopening by
        ' msTable.
        msTable = GetSymTable(sSymbol, mnSymbolType)
        msSymbol = sSymbol

        'Set flags once
        SetInDatabaseFlags()

        'Apparently there is a problem in symbol manager that allows two members of the same
        'symbolkey to be committed to the database. Although such a problem should not occur, having 2 or more
        'entries in the database that nonetheless are duplicates of each other, we should not let a problem
        'get worse. If a spread (and only a spread) is found to be in BOTH AllSpreads48 and Spreads48,
        'Set the type to sytFutureSpreads.

        If mnSymbolType = enuSymbolType.enuSymbolTypeStockSpread AndAlso mbInDatabase Then
            ' The row's SymbolType column is read through GetFieldInteger, which checks the focus
            ' list first. Any value other than stock spread turns the type into future spread;
            ' both types map to the AllSpreads table.
            Dim nAltSpreadType As enuSymbolType
            nAltSpreadType = GetFieldInteger("SymbolType")
            If nAltSpreadType <> mnSymbolType Then
                mnSymbolType = enuSymbolType.enuSymbolTypeFutureSpread
            End If
        End If

        'RULE: If a symbol is found in the focus list but not in the database,
        'check whether it is in the opposite database - in which case it should
        'be a spread. From this point forward assume it's the right type, and
        'change the sytSpread to the appropriate type (sytStockSpreads or
        'sytAllSpreads)...
        If mbInFocusList And Not mbInDatabase Then
            ' A scratch instance does the database-only scan so this instance's open recordsets
            ' are untouched; its ByRef results land directly in msCountry, msExchange and
            ' mnSymbolType. Example: a focus list symbol whose only row is in Futures comes back
            ' with that row's FutureSubType, country and exchange.
            Dim oSymbolCriteria As New CSymbol

            If oSymbolCriteria.LookupDBSymbol(msSymbol, msCountry, msExchange, mnSymbolType, Nothing, True) Then

                'Found in the symbols32 db.  set symbols table and reset recordsets
                '(everything else is left as is)
                msTable = GetSymTable(msSymbol, mnSymbolType)
                ' CloseRecordsets also closes the focus and confirm lists and clears
                ' mbInFocusList, and SetInDatabaseFlags reopens only the symbols-side tables, so
                ' the three SetField calls below reach the database row alone.
                CloseRecordsets()
                SetInDatabaseFlags()
                SetField("Country", msCountry)
                SetField("ExchangeName", msExchange)
                SetField("Type", mnSymbolType)
            End If
            ' The scratch instance is released on both outcomes of the lookup.
            oSymbolCriteria.Dispose()
        End If

        ' Common fields are cached only when at least one store holds the symbol; otherwise the
        ' previously cached values remain.
        If mbInDatabase Or mbInFocusList Then
            SetCommonFields()
        End If
    End Sub

    ''' <summary>
    ''' Ensures an RPaths row exists for the index, creating it with the path name and a zero count,
    ''' then stores the index in the database row's source column. mrsPaths must already be open,
    ''' which happens only when the symbol was found in its table; an existing row keeps its path
    ''' even when sPathName differs.
    ''' </summary>
    Public Sub SetDataSource(ByVal nPathIndex As Short, ByVal sPathName As String)

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            mrsPaths.Seek("=", nPathIndex)

            If mrsPaths.NoMatch Then
                mrsPaths.AddNew()
                mrsPaths.Fields("[Index]").Value = nPathIndex
                mrsPaths.Fields("[Path]").Value = sPathName
                mrsPaths.Fields("[Count]").Value = 0
                mrsPaths.Update()
                mbInPaths = True
            End If

            'Set source path name in the database
            SetDBField("source", nPathIndex)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: the joined and paths seeks use columns of the database row, and both return
    ''' early when mbInDatabase is False.
    ''' </summary>
    Private Sub SetInDatabaseFlags()
        SetInDatabaseFlag()
        SetInJoinedFlag()
        SetInPathsFlag()
    End Sub

    ''' <summary>
    ''' Opens the symbols table lazily and records its field list at the same moment; later calls
    ''' only reseek. An empty msSymbol returns with the flag False.
    ''' </summary>
    Private Sub SetInDatabaseFlag()
        mbInDatabase = False
        If msSymbol = "" Then Exit Sub

        If mrsDatabase Is Nothing Then
            mrsDatabase = goGlobals.gdbSymbols.OpenRecordset(msTable, dao.RecordsetTypeEnum.dbOpenTable)
            msDatabaseFields = goSymbolMgr.RecordsetFields(mrsDatabase, mnSymbolType)
            mrsDatabase.Index = "SymbolKey"
        End If

        mrsDatabase.Seek("=", msSymbol)
        mbInDatabase = Not mrsDatabase.NoMatch
    End Sub

    ''' <summary>
    ''' Only futures and forex have a joined row. sTable holds the name of the database column whose
    ''' value keys the Commodities seek, not a table name.
    ''' </summary>
    Private Sub SetInJoinedFlag()
        Dim sTable As String

        mbInJoined = False
        'Can't check unless this is already set
        If msSymbol = "" Or Not mbInDatabase Then Exit Sub

        Select Case mnSymbolType
            Case enuSymbolType.enuSymbolTypeFuture, enuSymbolType.enuSymbolTypeForex
                'This is a future or forex symbol: Check the Commodities table
                sTable = "Commodity"
            Case Else
                'Other types do not require joins
                mbInJoined = False
                Exit Sub
        End Select

        If mrsJoined Is Nothing Then
            'Open the join table
            Select Case mnSymbolType
                Case enuSymbolType.enuSymbolTypeFuture, enuSymbolType.enuSymbolTypeForex
                    'This is a future or forex symbol: Check the Commodities table
                    mrsJoined = goGlobals.gdbSymbols.OpenRecordset("Commodities", dao.RecordsetTypeEnum.dbOpenTable)
                    msJoinedFields = goSymbolMgr.RecordsetFields(mrsJoined, mnSymbolType)
                    mrsJoined.Index = "CommodityKey"
            End Select
        End If

        ' Seeks CommodityKey with the Commodity value of the current database row, so mrsDatabase
        ' must be positioned on this symbol.
        mrsJoined.Seek("=", mrsDatabase.Fields(sTable))
        mbInJoined = Not mrsJoined.NoMatch
    End Sub

    ''' <summary>
    ''' Locates the RPaths row whose SourceKey equals the source column of the database row; symbols
    ''' not in their table get no paths row.
    ''' </summary>
    Private Sub SetInPathsFlag()
        mbInPaths = False
        'Can't check unless this is already set
        If msSymbol = "" Or Not mbInDatabase Then Exit Sub

        If mrsPaths Is Nothing Then
            'Open the paths table
            mrsPaths = goGlobals.gdbSymbols.OpenRecordset("RPaths", dao.RecordsetTypeEnum.dbOpenTable)
            msPathsFields = goSymbolMgr.RecordsetFields(mrsPaths, mnSymbolType)
            mrsPaths.Index = "SourceKey"
        End If

        mrsPaths.Seek("=", mrsDatabase.Fields("source"))
        mbInPaths = Not mrsPaths.NoMatch
    End Sub

    ''' <summary>
    ''' Tries each type in manSymbolTypes in order, presetting it and reopening the symbol, and
    ''' stops at the first type under which the symbol is in its table or the focus list. Because a
    ''' focus list entry overrides the preset, a focus list symbol matches on the first pass. With
    ''' no match the type is left invalid and False is returned.
    ''' </summary>
    Public Function FindSymbol(ByVal sSymbol As String) As Boolean
        Dim i As Integer

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            For i = 0 To mnNumSymbolTypes - 1
                SymType = manSymbolTypes(i)
                SetSymbolInternal(sSymbol, "CSymbol.FindSymbol")
                ' When the nested open kept the symbol (compared case-insensitively), the table is
                ' re-derived from the scanned type.
                If StrComp(msSymbol, sSymbol, vbTextCompare) = 0 Then msTable = GetSymTable(sSymbol, manSymbolTypes(i))
                If mbInDatabase Or mbInFocusList Then
                    'For futures and forex, the sub type variable over-rides database value
                    If manSymbolTypes(i) = enuSymbolType.enuSymbolTypeFuture Or manSymbolTypes(i) = enuSymbolType.enuSymbolTypeForex Then mnSymbolType = GetDBFieldShort("FutureSubType")
                    FindSymbol = True
                    Exit Function
                End If
            Next
            ' Reached only when no type matched.
            mnSymbolType = enuSymbolType.enuSymbolTypeInvalid
            FindSymbol = False

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Adds a row for the symbol under the given type when none exists, filling a blank exchange or
    ''' country with the trade period manager's defaults. Returns True only when a row was inserted;
    ''' an existing symbol returns False but is still reopened, and a missing table recordset
    ''' returns False at once.
    ''' </summary>
    Public Function AddNew(ByVal sSymbol As String, ByVal sName As String, ByVal nType As enuSymbolType, ByVal sExchange As String, ByVal sCountry As String) As Boolean

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            ' The preset makes SetSymbolInternal open the table for nType instead of scanning; a
            ' focus list entry would still override it.
            SymType = nType

            SetSymbolInternal(sSymbol, "CSymbol.AddNew")

            AddNew = False
            If mrsDatabase Is Nothing Then
                AddNew = False
                Exit Function
            End If
            If Not InDatabase Then
                'Add new record
                mrsDatabase.AddNew()
                mrsDatabase.Fields("symbol").Value = sSymbol
                mrsDatabase.Fields("name").Value = sName
                If Len(Trim(sExchange)) > 0 Then
                    mrsDatabase.Fields("ExchangeName").Value = sExchange
                Else
                    mrsDatabase.Fields("ExchangeName").Value = goTradePeriodMgr.DefaultExchange
                End If
                If Len(Trim(sCountry)) > 0 Then
                    mrsDatabase.Fields("Country").Value = sCountry
                Else
                    mrsDatabase.Fields("Country").Value = goTradePeriodMgr.DefaultCountry
                End If
                ' Commits the insert; only the columns set above are filled by this method.
                mrsDatabase.Update()
                AddNew = True
            End If

            'Set symbol to blank to clear out current contents
            msSymbol = ""

            'Reopen with the type given this time so it doesn't search around
            SymType = nType
            ' Reopening with the type preset again reseeks the table, so InDatabase and the cached
            ' fields now come from the stored row.
            SetSymbolInternal(sSymbol, "CSymbol.AddNew")

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Closes and reopens the current symbol so flags, field lists and cached values are refreshed
    ''' from the tables; SetSymbol would skip this for an unchanged symbol. An empty symbol ends in
    ''' Reset.
    ''' </summary>
    Public Sub ReQuery()

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            CloseRecordsets()
            SetSymbolInternal(msSymbol, "CSymbol.ReQuery")
        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' The typed getters share one path: GetField looks in the focus list first and otherwise in
    ''' the database, joined and paths tables. The DAO type argument only picks the default when no
    ''' store lists the field; once a recordset is found, ConvertNull uses the column's real type.
    ''' </summary>
    Public Function GetFieldDate(ByVal sField As String) As Date

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetFieldDate = DirectCast(GetField(sField, dao.DataTypeEnum.dbDate), Date)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' DirectCast needs the stored value to be a String already; a missing or null field yields an
    ''' empty string.
    ''' </summary>
    Public Function GetFieldString(ByVal sField As String) As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetFieldString = DirectCast(GetField(sField, dao.DataTypeEnum.dbText), String)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' The integer DAO type only selects a zero default; CShort converts whatever numeric value the
    ''' column holds, and values outside the Short range overflow.
    ''' </summary>
    Public Function GetFieldShort(ByVal sField As String) As Short

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetFieldShort = CShort((GetField(sField, dao.DataTypeEnum.dbInteger)))

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Used by SetSymbolInternal's spread check and SetField's signal handling, so it sees a focus
    ''' list value before the database one.
    ''' </summary>
    Public Function GetFieldInteger(ByVal sField As String) As Integer

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetFieldInteger = CInt(GetField(sField, dao.DataTypeEnum.dbLong))

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Assigned without explicit conversion, relying on Option Strict Off to convert the object to
    ''' Double; a null field gives 0.
    ''' </summary>
    Public Function GetFieldDouble(ByVal sField As String) As Double

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetFieldDouble = GetField(sField, dao.DataTypeEnum.dbDouble)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' As with GetFieldDouble, the conversion to Single is implicit under Option Strict Off; a null
    ''' field gives 0.
    ''' </summary>
    Public Function GetFieldSingle(ByVal sField As String) As Single

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetFieldSingle = GetField(sField, dao.DataTypeEnum.dbSingle)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' A null or unlisted field gives False.
    ''' </summary>
    Public Function GetFieldBoolean(ByVal sField As String) As Boolean

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetFieldBoolean = DirectCast(GetField(sField, dao.DataTypeEnum.dbBoolean), Boolean)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes a value to every store that lists the field, in the order focus list, joined table,
    ''' database, unlike GetField which reads only the first match. Values for signal, advise, bars
    ''' and type fields are transformed first. Errors inside are logged and reported but not
    ''' rethrown, so callers receive no failure signal.
    ''' </summary>
    Public Sub SetField(ByVal sField As String, ByVal vValue As Object)
        Dim sFields As String
        Dim vNewValue As Object

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            Try
                ' The pipe-wrapped upper-case name is the token matched against the field lists
                ' and the suffix tests below.
                sFields = "|" & UCase(sField) & "|"
                'If SIG value, then mask it
                If InStr(sFields, "_SIG") Then
                    ' Any field name containing _SIG, even inside a longer name, has its value
                    ' converted to Integer and passed through MaskSignal before storing.
                    vNewValue = MaskSignal(CInt(vValue), 0)
                Else
                    vNewValue = vValue
                End If

                'If Advise, clear date on empty
                If InStr(sFields, "_ADV") <> 0 AndAlso CInt(vNewValue) = 0 Then vNewValue = DBNull.Value
                'If Bars, clear date on empty
                If InStr(sFields, "_BARS") <> 0 AndAlso CInt(vNewValue) = 0 Then vNewValue = DBNull.Value

                ' For a _TYPE field the period prefix is decoded to find its sibling SIG field.
                ' Example: if that SIG holds the legacy -10 and the new type value is 1, the SIG
                ' becomes -7; with -1 it becomes -8; any other nonzero value leaves -10 but still
                ' rewrites it. A zero type value skips this block.
                If InStr(sFields, "_TYPE") Then
                    'Get familyid and bartype from _Type field.
                    Dim nBarType As enuPeriodicity
                    Dim nCompression As Short
                    Dim sFamilyID As String

                    ' The decoded bar type and compression feed FieldPrefix to build the SIG field
                    ' name.
                    CPeriod.DeductPrefix(sField, nBarType, nCompression, sFamilyID)

                    Dim sSIGField As String = UCase(CPeriod.FieldPrefix(nBarType, nCompression)) & "SIG"
                    Dim lPrevSig As Integer = GetFieldInteger(sSIGField)

                    'Handle legacy -10s
                    If lPrevSig = -10 And CBool(vValue) Then
                        Select Case CInt(vValue)
                            Case 1
                                lPrevSig = -7
                            Case -1
                                lPrevSig = -8
                        End Select

                        'Important: Type field must be set in relation to actual PRESENCE of data for that field.
                        'So make sure both database field and focuslist field are set as appropriate.
                        If InFocusList AndAlso InStr(msFocusListFields, sSIGField) Then
                            ' Inside a batch the focus list is already in edit mode, so the value
                            ' is just assigned; outside one it gets its own Edit and Update.
                            If mbEditing Then
                                mrsFocusList.Fields(sSIGField).Value = lPrevSig
                            Else
                                mrsFocusList.Edit()
                                mrsFocusList.Fields(sSIGField).Value = lPrevSig
                                mrsFocusList.Update()
                            End If
                        End If

                        SetDBField(sSIGField, lPrevSig)
                    End If
                End If

                ' The focus list write happens only when the symbol is in it and its field list
                ' names the field.
                If mbInFocusList And Not (mrsFocusList Is Nothing) Then
                    If InStr(msFocusListFields, sFields) Then
                        If Not mbEditing Then mrsFocusList.Edit()
                        ' Memo and long binary columns receive the value through AppendChunk,
                        ' except that Nothing or a null is assigned directly.
                        If mrsFocusList.Fields(sField).Type = dao.DataTypeEnum.dbLongBinary Or mrsFocusList.Fields(sField).Type = dao.DataTypeEnum.dbMemo Then
                            If (vNewValue Is Nothing) OrElse vNewValue Is DBNull.Value Then
                                mrsFocusList.Fields(sField).Value = vNewValue
                            Else
                                mrsFocusList.Fields(sField).AppendChunk(vNewValue)
                            End If
                        Else
                            mrsFocusList.Fields(sField).Value = vNewValue
                        End If

                        If Not mbEditing Then mrsFocusList.Update()
                    End If
                End If

                ' The joined Commodities row receives the same value when it lists the field, so
                ' every symbol joined to that row reads the changed value.
                If mbInJoined And Not (mrsJoined Is Nothing) Then
                    If InStr(msJoinedFields, sFields) Then
                        If Not mbEditing Then mrsJoined.Edit()
                        If mrsJoined.Fields(sField).Type = dao.DataTypeEnum.dbLongBinary Or mrsJoined.Fields(sField).Type = dao.DataTypeEnum.dbMemo Then
                            If (vNewValue Is Nothing) OrElse vNewValue Is DBNull.Value Then
                                mrsJoined.Fields(sField).Value = vNewValue
                            Else
                                mrsJoined.Fields(sField).AppendChunk(vNewValue)
                            End If
                        Else
                            mrsJoined.Fields(sField).Value = vNewValue
                        End If
                        If Not mbEditing Then mrsJoined.Update()
                    End If
                End If

                ' Attempted last; SetDBField does nothing unless the symbol is in its table and
                ' the table lists the field.
                SetDBField(sField, vNewValue)

            Catch ex As System.Exception
                ' The COM error code that the log text names as a deleted record is logged and
                ' swallowed; every other error is logged and shown through Report, and is not
                ' rethrown either.
                If (TypeOf ex Is System.Runtime.InteropServices.COMException) AndAlso (DirectCast(ex, System.Runtime.InteropServices.COMException).ErrorCode = -2146825121) Then
                    Log("{0} - CSymbol.SetField({1}): Record deleted error - {2} (handled).", msSymbol, sField, DirectCast(ex, System.Runtime.InteropServices.COMException).ErrorCode)
                Else
                    Log(msSymbol & ": " & ex.Message)
                    Report("Problem encountered setting value for field = " & sField & vbCrLf & "with value = " & CStr(ScreenForNull(vValue, "<NULL>")))
                End If
            End Try

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' The GetDB getters skip the focus list and read only the database, joined or paths tables.
    ''' </summary>
    Public Function GetDBFieldDate(ByVal sField As String) As Date

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetDBFieldDate = DirectCast(GetDBField(sField, dao.DataTypeEnum.dbDate), Date)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Used by Name, Format and PathName, so those return the stored table values rather than focus
    ''' list copies.
    ''' </summary>
    Public Function GetDBFieldString(ByVal sField As String) As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetDBFieldString = DirectCast(GetDBField(sField, dao.DataTypeEnum.dbText), String)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' The integer type argument only sets the zero default; CShort converts the actual column
    ''' value.
    ''' </summary>
    Public Function GetDBFieldShort(ByVal sField As String) As Short

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetDBFieldShort = CShort(GetDBField(sField, dao.DataTypeEnum.dbInteger))

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' The long DAO type only chooses the zero default returned when no table lists the field.
    ''' </summary>
    Public Function GetDBFieldInteger(ByVal sField As String) As Integer

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetDBFieldInteger = CInt(GetDBField(sField, dao.DataTypeEnum.dbLong))

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' The type argument only chooses the fallback: a field no table lists gives integer zero,
    ''' which CSng turns into 0; present values keep their column type.
    ''' </summary>
    Public Function GetDBFieldSingle(ByVal sField As String) As Single

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetDBFieldSingle = CSng(GetDBField(sField, dao.DataTypeEnum.dbInteger))

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GetDBFieldSingle: the real column type governs present and null values, and
    ''' the integer default applies only when no table lists the field.
    ''' </summary>
    Public Function GetDBFieldDouble(ByVal sField As String) As Double

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetDBFieldDouble = CDbl(GetDBField(sField, dao.DataTypeEnum.dbInteger))

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    Public Function GetDBFieldBoolean(ByVal sField As String) As Boolean

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetDBFieldBoolean = DirectCast(GetDBField(sField, dao.DataTypeEnum.dbBoolean), Boolean)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes to the symbols-table row only, and only when the symbol is in that table and the
    ''' table lists the field; any other call does nothing. Outside a batch each call is its own
    ''' Edit and Update.
    ''' </summary>
    Public Sub SetDBField(ByVal sField As String, ByVal vValue As Object)
        Dim sFields As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            sFields = "|" & UCase(sField) & "|"
            Try
                If mbInDatabase Then
                    If InStr(msDatabaseFields, sFields) Then
                        If Not mbEditing Then mrsDatabase.Edit()
                        If mrsDatabase.Fields(sField).Type = dao.DataTypeEnum.dbLongBinary Or mrsDatabase.Fields(sField).Type = dao.DataTypeEnum.dbMemo Then
                            If (vValue Is Nothing) OrElse vValue Is DBNull.Value Then
                                mrsDatabase.Fields(sField).Value = vValue
                            Else
                                mrsDatabase.Fields(sField).AppendChunk(vValue)
                            End If
                        Else
                            mrsDatabase.Fields(sField).Value = vValue
                        End If
                        If Not mbEditing Then mrsDatabase.Update()
                    End If
                End If
            Catch ex As System.Exception
                ' Handled like SetField: the deleted-record code is only logged; other errors are
                ' logged and reported with the current Err description.
                If (TypeOf ex Is System.Runtime.InteropServices.COMException) AndAlso (DirectCast(ex, System.Runtime.InteropServices.COMException).ErrorCode = -2146825121) Then
                    Log("{0} - CSymbol.SetDBField({1}): Record deleted error - {2} (handled).", msSymbol, sField, DirectCast(ex, System.Runtime.InteropServices.COMException).ErrorCode)
                Else
                    Log(msSymbol & ": " & ex.Message)
                    Report("Problem encountered setting value for field = " & sField & vbCrLf & "with value = " & CStr(ScreenForNull(vValue, "<NULL>")) & vbCrLf & "Error: " & Err.Description)
                End If
            End Try

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every column of the focus list row and, for each, hands DAOCopyField the focus list
    ''' and the first of database, joined or paths tables whose field list holds that column. The
    ''' walk is one Edit and Update of the focus list unless a batch is open. Symbols not in the
    ''' focus list are untouched.
    ''' </summary>
    Public Sub CopyFields()
        Dim dExact As dao.Field
        Dim sFieldList As String
        Dim sField As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            If InFocusList Then

                If Not mbEditing Then mrsFocusList.Edit()

                For Each dExact In mrsFocusList.Fields
                    sField = UCase(dExact.Name)
                    sFieldList = "|" & UCase(dExact.Name) & "|"

                    ' The ElseIf chain gives the database table precedence over joined and paths
                    ' when several list the same column.
                    If InDatabase And (InStr(msDatabaseFields, sFieldList) <> 0) Then
                        DAOCopyField(mrsFocusList, mrsDatabase, sField, sField)
                    ElseIf InJoined And (InStr(msJoinedFields, sFieldList) <> 0) Then
                        DAOCopyField(mrsFocusList, mrsJoined, sField, sField)
                    ElseIf InPaths And (InStr(msPathsFields, sFieldList) <> 0) Then
                        DAOCopyField(mrsFocusList, mrsPaths, sField, sField)
                    End If
                Next

                If Not mbEditing Then mrsFocusList.Update()

            End If

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Answers whether any store holding the symbol lists the field, checking focus list, database,
    ''' joined and paths in turn; the confirm list is not consulted. Each InStr position is assigned
    ''' to the Boolean, where under Option Strict Off any nonzero position becomes True.
    ''' </summary>
    Public Function IsField(ByVal sField As String) As Boolean
        Dim sFields As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            'Really should call GetFieldValue but this is more efficient ...
            IsField = False
            sFields = "|" & UCase(sField) & "|"
            If mbInFocusList Then IsField = InStr(msFocusListFields, sFields)
            If IsField Then Exit Function
            If mbInDatabase Then IsField = InStr(msDatabaseFields, sFields)
            If IsField Then Exit Function
            If mbInJoined Then IsField = InStr(msJoinedFields, sFields)
            If IsField Then Exit Function
            If mbInPaths Then IsField = InStr(msPathsFields, sFields)
            If IsField Then Exit Function

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the Price Factor and Margin for a particular symbol type from
    ''' the symbols database. Also returns the typical price for calc purposes.
    ''' </summary>
    Public Sub GetPriceFactorAndMargin(ByRef fPriceFactor As Double, ByRef fMargin As Double, ByRef fTypicalPrice As Double)

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            ' Example: a future with PFactor 0 and Margin 2000 returns factor 1 and margin 2000; a
            ' forex symbol with LotSize 0 returns factor 100000. Other types return without
            ' assigning, so the caller's values pass through unchanged.
            Select Case mnSymbolType
                Case enuSymbolType.enuSymbolTypeFuture
                    fPriceFactor = GetDBFieldDouble("PFactor")
                    fMargin = GetDBFieldDouble("Margin")
                    If fPriceFactor = 0 Then fPriceFactor = 1
                    fTypicalPrice = GetDBFieldDouble("Typical")
                Case enuSymbolType.enuSymbolTypeForex
                    fPriceFactor = GetDBFieldDouble("LotSize")
                    If fPriceFactor = 0 Then fPriceFactor = 100000
                    fMargin = GetDBFieldDouble("Margin")
                    fTypicalPrice = GetDBFieldDouble("Typical")
                    'All other Types (stocks, options, etc.) do not support PriceFactors/Margins
            End Select

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    'Returns price factor according to typical price.
    Public Function UpdatePriceFactorByTypical(ByVal dPriceFactor As Double, ByVal dTypicalPrice As Double, ByVal fClose As Single) As Double

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            Dim Exp As Double
            Dim mul As Double

            ' Preset so both the early exit and any handled exception return the unscaled factor.
            UpdatePriceFactorByTypical = dPriceFactor

            'If not set or excessive, then exit.
            If dTypicalPrice <= 0 Or fClose <= 0 Or dPriceFactor = 0 Then Exit Function

            'Get exponent of typical price plus .5 & compare to zero.
            Exp = Math.Log(dTypicalPrice / fClose) / Math.Log(10)

            'Determine number of zeroes (check after decimal point)
            'GS log function does not recognize even powers of 10, hence the add/subtract .5.
            If Exp > 0.5 Then
                ' The base-10 exponent of typical divided by close is rounded to the nearest whole
                ' power. Example: typical 1500 and close 15 give ratio 100, exponent 2, so mul is
                ' 100; a ratio of 5 gives exponent about 0.70, Int(1.20) is 1, so mul is 10.
                mul = 10 ^ Int(Exp + 0.5)
            ElseIf Exp < -0.5 Then
                ' The negative side mirrors it: typical 1.5 and close 150 give exponent -2, so mul
                ' is 0.01 and the factor shrinks a hundredfold.
                mul = 10 ^ -Int(Math.Abs(Exp) + 0.5)
            Else
                ' Ratios between about 0.32 and 3.16 leave the factor unchanged.
                mul = 1
            End If

            'Adjust price factor accordingly and update.
            UpdatePriceFactorByTypical = dPriceFactor * mul

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Starts a batch by putting the focus list, confirm list and database row into edit mode where
    ''' the symbol is present, and sets mbEditing if any was. The section number records which step
    ''' failed; the inner catch logs it and rethrows to the outer handler.
    ''' </summary>
    Public Sub BeginUpdate()

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            Dim lSectionID As Short

            'Modified 8/2/2013 to log error with BeginUpdate label that fails call.

            Try
                lSectionID = 1
                If InFocusList Then
                    lSectionID = 2
                    mrsFocusList.Edit()
                    mbEditing = True
                End If

                lSectionID = 3
                If InConfirmList Then
                    lSectionID = 4
                    mrsConfirmList.Edit()
                    mbEditing = True
                End If

                lSectionID = 5
                If InDatabase Then
                    lSectionID = 6
                    mrsDatabase.Edit()
                    mbEditing = True
                End If

            Catch ex As Exception
                Log("BeginUpdate: Label=" & lSectionID)
                Throw
            End Try

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the batch by updating each store still in edit mode, then clears mbEditing; it does
    ''' nothing when no batch is open. The focus list row is refreshed through goOTProcessCallback
    ''' after its update so the displayed row matches the stored values.
    ''' </summary>
    Public Sub EndUpdate()

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            'Update all databases currently open for this symbol
            If Not mbEditing Then Exit Sub

            ' EditMode is checked so a store that is not in edit mode is not updated.
            If InFocusList AndAlso mrsFocusList.EditMode <> dao.EditModeEnum.dbEditNone Then
                mrsFocusList.Update()
                goOTProcessCallback.frmFocusListRefreshRow(msSymbol, msCountry, msExchange, mnSymbolType)
            End If

            If InConfirmList AndAlso mrsConfirmList.EditMode <> dao.EditModeEnum.dbEditNone Then
                mrsConfirmList.Update()
            End If

            If InDatabase AndAlso mrsDatabase.EditMode <> dao.EditModeEnum.dbEditNone Then
                mrsDatabase.Update()
            End If
            ' Cleared only after all updates succeed; if an update throws, the batch flag stays
            ' set.
            mbEditing = False

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' The incoming type is trusted only when the recordset is Nothing; otherwise DataType replaces
    ''' it with the column's real type, which also decides the default for EOF, BOF and null. A
    ''' failure is logged with its checkpoint before being rethrown.
    ''' </summary>
    Private Function ConvertNull(ByVal rs As dao.Recordset, ByVal sField As String, ByVal nFieldType As dao.DataTypeEnum) As Object
        'Returns the value of a given field or appropriate default value
        'DEFAULT_ERRVAL appropriate for field type if value equals DBNull or recordset is
        'Nothing, EOF or BOF.

        Dim nCheckpoint As Short ' For "MOTO" error logging

        Try
            nCheckpoint = 1

            'This routine also worked as a CLASS to unify the calling format of DB calls,
            'so watch that when reviewing this code.
            '-> moved to CSymbol

            If rs Is Nothing Then
                'Return default instead
                ConvertNull = GetDefaultFieldValue(nFieldType)
                Exit Function
            End If

            nCheckpoint = 2
            'Better to get the value type from the rs to avoid unexpected COM error
            nFieldType = DataType(rs, sField)

            nCheckpoint = 3
            'For EOF/BOF conditions, tough call whether to return Nothing, zero for the value, or True for failure ...
            If rs.BOF OrElse rs.EOF Then
                'Return default instead
                ConvertNull = GetDefaultFieldValue(nFieldType)
                Exit Function
            End If

            nCheckpoint = 4
            If Not rs.Fields(sField).Value Is System.DBNull.Value Then
                nCheckpoint = 5
                ' Memo and long binary values are read whole with GetChunk from offset 0 over the
                ' field's size rather than through Value.
                If nFieldType = dao.DataTypeEnum.dbLongBinary Or nFieldType = dao.DataTypeEnum.dbMemo Then
                    'Workaround for error: Field::GetValue Access Denied
                    ConvertNull = rs.Fields(sField).GetChunk(0, rs.Fields(sField).FieldSize)
                Else
                    ConvertNull = rs.Fields(sField).Value
                End If
            Else
                nCheckpoint = 6
                ConvertNull = GetDefaultFieldValue(nFieldType)
            End If
            Exit Function

        Catch ex As System.Exception
            ' Logs whether the recordset was Nothing, the field, symbol, resolved type and last
            ' checkpoint reached, then rethrows so the caller's handler still sees the error.
            Log(CStr(rs Is Nothing) & " " & sField & " " & msSymbol & " " & nFieldType & " " & nCheckpoint)
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Inserts a bare row into whichever table mrsDatabase currently holds, with trimmed symbol and
    ''' default country and exchange. It neither reopens nor reseeks, so InDatabase and the cached
    ''' fields stay as they were; any failure, including no open recordset, returns False without
    ''' logging.
    ''' </summary>
    Public Function AddSymbol(ByVal sSymbol As String) As Boolean

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            'Adds symbol to Symbols32 db.
            Try
                mrsDatabase.AddNew()
                mrsDatabase.Fields("Symbol").Value = Trim(sSymbol)
                mrsDatabase.Fields("Country").Value = goTradePeriodMgr.DefaultCountry
                mrsDatabase.Fields("ExchangeName").Value = goTradePeriodMgr.DefaultExchange
                mrsDatabase.Update()
                AddSymbol = True
            Catch ex As Exception
                AddSymbol = False
            End Try

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Closes all recordsets while keeping the symbol text, so AcquireFocusList can reopen it
    ''' later.
    ''' </summary>
    Public Sub ReleaseFocusList()

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            CloseRecordsets()

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the current symbol through SetSymbolInternal, which re-registers with the symbol
    ''' manager and reseeks every store.
    ''' </summary>
    Public Sub AcquireFocusList()

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            'NOT a new thing: Since all functions keep current symbol state in sync with the
            'database, at any time the function AcquireFocusListSymbol() is called, the application
            'can be assured that the current symbol is the best currency available.
            SetSymbolInternal(msSymbol, "CSymbol.AcquireFocusList")
        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the interface's field category to DAO column types: string accepts text or memo, long
    ''' accepts byte, integer, long or big integer, double accepts single, double or currency, and
    ''' single, date, boolean and binary need an exact match. An unknown category raises an error.
    ''' </summary>
    Private Function CheckFieldType(ByVal rs As dao.Recordset, ByVal sField As String, ByVal nType As enuFieldType) As Boolean
        Dim fldCheck As dao.Field

        fldCheck = rs.Fields(sField)
        Select Case nType
            Case enuFieldType.enuFieldTypeString
                CheckFieldType = (fldCheck.Type = dao.DataTypeEnum.dbText Or fldCheck.Type = dao.DataTypeEnum.dbMemo)
            Case enuFieldType.enuFieldTypeDate
                CheckFieldType = (fldCheck.Type = dao.DataTypeEnum.dbDate)
            Case enuFieldType.enuFieldTypeBoolean
                CheckFieldType = (fldCheck.Type = dao.DataTypeEnum.dbBoolean)
            Case enuFieldType.enuFieldTypeLong
                CheckFieldType = (fldCheck.Type = dao.DataTypeEnum.dbByte Or fldCheck.Type = dao.DataTypeEnum.dbBigInt Or fldCheck.Type = dao.DataTypeEnum.dbLong Or fldCheck.Type = dao.DataTypeEnum.dbInteger)
            Case enuFieldType.enuFieldTypeSingle
                CheckFieldType = (fldCheck.Type = dao.DataTypeEnum.dbSingle)
            Case enuFieldType.enuFieldTypeDouble
                CheckFieldType = (fldCheck.Type = dao.DataTypeEnum.dbSingle Or fldCheck.Type = dao.DataTypeEnum.dbDouble Or fldCheck.Type = dao.DataTypeEnum.dbCurrency)
            Case enuFieldType.enuFieldTypeBinary
                CheckFieldType = (fldCheck.Type = dao.DataTypeEnum.dbBinary)
            Case Else
                'Raise an error.
                Err.Raise(ERROR_INVALID_FIELD_TYPE, "CheckFieldType", "Invalid field type: " & nType)
        End Select
    End Function

    ''' <summary>
    ''' Existence is decided by the first store, in the order focus list, database, joined, paths,
    ''' then confirm list when bConfirm is set, whose field list holds the name, and only that
    ''' store's column type is checked. Example: a field listed as text in the focus list and as a
    ''' date in the database is reported absent for a date request.
    ''' </summary>
    Private Function FieldExists(ByVal sField As String, ByVal nType As enuFieldType, ByVal bConfirm As Boolean) As Boolean

        Dim sFieldList As String

        ' Determine whether field exists
        ' Map to our four tables: Focuslist, ConfirmList, Symbols*, Commodities, RPaths
        sFieldList = "|" & UCase(sField) & "|"

        ' Determine whether field exists.
        If mbInFocusList AndAlso (InStr(msFocusListFields, sFieldList) <> 0) Then
            FieldExists = CheckFieldType(mrsFocusList, sField, nType)
        ElseIf mbInDatabase AndAlso (InStr(msDatabaseFields, sFieldList) <> 0) Then
            FieldExists = CheckFieldType(mrsDatabase, sField, nType)
        ElseIf mbInJoined AndAlso (InStr(msJoinedFields, sFieldList) <> 0) Then
            FieldExists = CheckFieldType(mrsJoined, sField, nType)
        ElseIf mbInPaths AndAlso (InStr(msPathsFields, sFieldList) <> 0) Then
            FieldExists = CheckFieldType(mrsPaths, sField, nType)
        ElseIf bConfirm And mbInConfirmList AndAlso (InStr(msConfirmListFields, sFieldList) <> 0) Then
            FieldExists = CheckFieldType(mrsConfirmList, sField, nType)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Resets every cached value to its default and then fills them from the stores; GetField reads
    ''' take the focus list value first, while tick size, expiry, exchange-all and broker route come
    ''' from the tables only. Futures read factor, margin, typical, tick size and expiry; forex goes
    ''' through SetCommonFieldsForex; options get a fixed factor of 100.
    ''' </summary>
    Private Sub SetCommonFields()
        'Extracts and caches common fields from the focus list and database from various databases.
        'Next step is to add an entry in the relevant member list for each symbol type and field type.

        ' Set Name Field.
        msName = ""
        msDisplaySymbol = String.Empty

        ' Set Commodity Field. (Futures, Options, Spreads, Commodities [IDs]).
        msCommodity = ""

        ' Set PriceFactor Field.
        mdPriceFactor = 1

        ' Set Lot Size.
        mdLotSize = 1000

        ' Set Margin Field. (Futures, Spreads, Commodities [IDs]).
        mdMargin = 0

        ' Set Consolidated TypicalPrice field.
        mfTypicalPrice = 0

        ' Set Pip field.
        mdPip = 0

        ' Set Spread Field.
        mdSpread = 0

        ' Set CurrencyRate field.
        mdCurrencyRate = 1

        ' Set Leverage.
        mdLeverage = 1

        ' Set first notice date.
        mdFirstNoticeDate = #1/1/1970# '5/20/2012 changed default value from 0 to 1/1/1970 to avoid errors.

        ' The commodity is cached before the forex branch, which uses it to decide the currency
        ' relation.
        msCommodity = GetFieldString("Commodity")
        msName = GetFieldString("name")

        If mnSymbolType = enuSymbolType.enuSymbolTypeFuture Then
            mdPriceFactor = GetFieldDouble("PFactor")
            ' A zero or missing PFactor is treated as 1, matching GetPriceFactorAndMargin.
            If mdPriceFactor = 0 Then mdPriceFactor = 1
            mdMargin = GetFieldDouble("Margin")
            mfTypicalPrice = GetFieldSingle("Typical")
            mdTickSize = GetDBFieldDouble("TickSize")
            mdFirstNoticeDate = GetDBFieldDate("Expires")
        ElseIf mnSymbolType = enuSymbolType.enuSymbolTypeForex Then
            ' The joined Commodities recordset and the Futures row are passed in, with the global
            ' currency fixed as USD.
            SetCommonFieldsForex(Me.mrsJoined, Me.mrsDatabase, msCommodity, "USD")
        ElseIf mnSymbolType = enuSymbolType.enuSymbolTypeOption Then
            mdPriceFactor = 100
        End If

        msExchange = GetFieldString("ExchangeName")
        ' A blank exchange falls back to the trade period manager's default, and the country does
        ' the same below.
        If msExchange = "" Then msExchange = goTradePeriodMgr.DefaultExchange

        msMainExchange = GetFieldString("Exchange")

        ' Only stocks and futures read ExchangeAll from their table; other types reuse the
        ' resolved exchange.
        If mnSymbolType = enuSymbolType.enuSymbolTypeStock OrElse mnSymbolType = enuSymbolType.enuSymbolTypeFuture Then
            msExchangeAll = GetDBFieldString("ExchangeAll")
        Else
            msExchangeAll = msExchange
        End If

        ' Broker route is read only for futures and commodities; other types reuse the exchange.
        If mnSymbolType = enuSymbolType.enuSymbolTypeFuture Or mnSymbolType = enuSymbolType.enuSymbolTypeCommodity Then
            msBrokerRoute = GetDBFieldString("BrokerRoute")
        Else
            msBrokerRoute = msExchange
        End If

        msCountry = GetFieldString("Country")
        If msCountry = "" Then msCountry = goTradePeriodMgr.DefaultCountry

    End Sub

    ''' <summary>
    ''' Resolves the request through goOTProcessCallback.ResolveSymbolEx, passing this symbol as the
    ''' current context, and opens the result in a new CSymbol; this instance is not changed.
    ''' Returns Nothing when resolution fails; the caller owns the new instance and its recordsets.
    ''' </summary>
    Public Function QuerySymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sClient As String) As INSSymbol
        Dim tResolved As tSymbol

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            'Does an upstream query to find symbol without changing this one.  can return nothing.
            Dim oSymbol As INSSymbol
            Dim oNewSymbol As CSymbol
            Dim tCurrent As tSymbol

            tCurrent.sSymbol = msSymbol
            tCurrent.sCountry = msCountry
            tCurrent.sExchange = msExchange
            tCurrent.nSymbolType = mnSymbolType
            If Not goOTProcessCallback.ResolveSymbolEx(sSymbol, sCountry, sExchange, nSymbolType, tCurrent, tResolved) Then
                QuerySymbol = Nothing
                Exit Function
            End If

            oNewSymbol = New CSymbol
            oSymbol = oNewSymbol
            'Initialize
            oSymbol.Initialize(tResolved.sSymbol, tResolved.sCountry, tResolved.sExchange, tResolved.nSymbolType, sClient)

            QuerySymbol = oSymbol

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Reads straight from the confirm list row with ConvertNull, bypassing the focus list and
    ''' field-list checks; a null value or a closed recordset gives the date default.
    ''' </summary>
    Private Function GetConfirmFieldDate(ByVal sField As String) As Date
        Dim sFields As String

        sFields = "|" & UCase(sField) & "|"
        GetConfirmFieldDate = DirectCast(ConvertNull(mrsConfirmList, sField, dao.DataTypeEnum.dbDate), Date)
    End Function

    ''' <summary>
    ''' Writes one field of the confirm list row only, with the same chunk handling as SetField; the
    ''' recordset must be open and positioned, which INSSymbol_SetDate checks through
    ''' mbInConfirmList.
    ''' </summary>
    Private Sub SetConfirmField(ByVal sField As String, ByVal vValue As Object)
        Dim sFields As String

        sFields = "|" & UCase(sField) & "|"

        ' Set field in confirmation list first then database.
        If Not mbEditing Then mrsConfirmList.Edit()
        If mrsConfirmList.Fields(sField).Type = dao.DataTypeEnum.dbLongBinary Or _
           mrsConfirmList.Fields(sField).Type = dao.DataTypeEnum.dbMemo Then
            If (vValue Is Nothing) OrElse vValue Is DBNull.Value Then
                mrsConfirmList.Fields(sField).Value = vValue
            Else
                mrsConfirmList.Fields(sField).AppendChunk(vValue)
            End If
        Else
            mrsConfirmList.Fields(sField).Value = vValue
        End If
        If Not mbEditing Then mrsConfirmList.Update()

    End Sub

    ''' <summary>
    ''' Reads the forex values from the database row, applies defaults, and derives the rate that
    ''' converts this pair to the global currency, recording whether the global currency is the
    ''' pair's base, counter or absent.
    ''' </summary>
    Private Sub SetCommonFieldsForex(ByVal rsCommodities As dao.Recordset, ByVal rsFutures As dao.Recordset, _
   ByVal sCommodity As String, ByVal sGlobalCurrency As String)
        'Set related fields.
        mdMargin = GetDBFieldDouble("Margin")
        mfTypicalPrice = GetDBFieldSingle("Typical")
        mdPip = GetDBFieldDouble("Pip")
        mdLotSize = GetDBFieldDouble("LotSize")
        mdSpread = GetDBFieldDouble("Spread")
        mdLeverage = GetDBFieldDouble("Leverage")
        mdTickSize = GetDBFieldDouble("TickSize")
        ' A zero tick size falls back to the pip.
        If mdTickSize = 0 Then mdTickSize = mdPip

        '100:1 is closer to the norm
        If mdLeverage <= 0 Then mdLeverage = 100

        'It's recommended to default to 100,000 (std lots) instead of 1000 (mini lots)
        'common standard for much of the (U.S.) world; many other parts of the world use 10,000 for FX contracts
        If mdLotSize = 0 Then mdLotSize = 1000

        'Future expiration... in IX, generally means "has higher OI".
        'There, making an adjustment for "roll" should make sense. However, we're not dealing with continuous
        'contracts here. By default, you should NOT care about expiration for futures; the program uses nearby
        'contracts. For commodities (e.g. equities), there is no reason at all to care about expiration... if
        'you have full historical data, you'll be seeing price differences every time there's a roll.
        'There should be no price factor for commodities and crossrates - either named or
        'dynamically computed. And if a crossrate isn't defined as in a Commodities table... use the future.
        mdPriceFactor = 1

        mdCurrencyRate = 1
        mnCurrencyIndicator = enuGlobalCurrencyIndicator.enuGlobalCurrencyBase

        Dim bCloseFutures As Boolean
        Dim sCCname As String = sCommodity

        ' The pair code needs at least six characters, three per currency; shorter codes keep the
        ' base indicator and a rate of 1.
        If Len(sCCname) < 6 Then Exit Sub

        ' Example with USD as global currency: EURUSD has USD in positions 4 to 6, so the
        ' indicator stays base and the rate stays 1. USDJPY has USD first, so it is the counter
        ' case and the rate is the row's Close. EURJPY matches neither, so the rate is cleared and
        ' SetExchangeRate searches for a USD cross.
        If StrComp(Mid(sCCname, 4, 3), sGlobalCurrency, vbTextCompare) = 0 Then
            Exit Sub
        ElseIf StrComp(Mid(sCCname, 1, 3), sGlobalCurrency, vbTextCompare) = 0 Then
            mnCurrencyIndicator = enuGlobalCurrencyIndicator.enuGlobalCurrencyCounter
            ' rsFutures is the symbol's own Futures recordset, whose current row supplies Close; a
            ' query by commodity is opened, and closed again, only when it is Nothing.
            If rsFutures Is Nothing Then
                Dim sSQL As String = "SELECT [Close] FROM Futures WHERE [Commodity] = '" & SQLFixup(sCommodity) & "'"
                rsFutures = goGlobals.gdbSymbols.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenForwardOnly, dao.RecordsetOptionEnum.dbReadOnly)
                'Indicate to close this recordset when through
                bCloseFutures = True
            End If
            ' Close is converted to Single and rounded to six decimals; a null Close counts as 0,
            ' which falls back to the typical price below.
            If Not rsFutures.EOF Then mdCurrencyRate = System.Math.Round(CSng(ScreenForNull(rsFutures.Fields("Close").Value, 0)), 6)
            If bCloseFutures Then rsFutures.Close()
            'Use typical price if no close available for commodity.
            If mdCurrencyRate = 0 Then mdCurrencyRate = System.Math.Round(mfTypicalPrice, 6)
        Else
            mnCurrencyIndicator = enuGlobalCurrencyIndicator.enuGlobalCurrencyNotPresent
            mdCurrencyRate = 0
        End If

        ' Any case still without a rate, including a counter pair with neither close nor typical
        ' price, goes to SetExchangeRate.
        If mdCurrencyRate = 0 Then
            If mdCurrencyRate = 0 Then
                Call SetExchangeRate(goGlobals.gdbSymbols, msCommodity, sGlobalCurrency)
            End If
        End If
        ' A zero rate is only logged; the log text says no signals are generated for such a
        ' symbol.
        If mdCurrencyRate = 0 Then Log(msSymbol & ": Crossrate vs USD not found. No signals will be generated.")

    End Sub

    'Compliant with Bar class and clsPeriodicity's FamilyIDs.
    Public Shared Function GetSymTable(ByVal sSymbol As String, ByVal nSymType As enuSymbolType) As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            ' Shared mapping from symbol type to table name, usable without an instance. Futures
            ' and forex share Futures, both spread types share AllSpreads, and any other type,
            ' including invalid, raises an error that the native exception filter may or may not
            ' handle.
            Select Case nSymType
                Case enuSymbolType.enuSymbolTypeStock ' 1
                    GetSymTable = "Stocks"
                Case enuSymbolType.enuSymbolTypeGroup ' 2
                    GetSymTable = "Industries" 'Groups
                Case enuSymbolType.enuSymbolTypeComposite ' 9
                    GetSymTable = "CustomGroups"
                Case enuSymbolType.enuSymbolTypeIndex ' 3
                    GetSymTable = "Indexes"
                Case enuSymbolType.enuSymbolTypeStockSpread ' 4
                    GetSymTable = "AllSpreads" 'Was Spreads48
                Case enuSymbolType.enuSymbolTypeCommodity ' 5
                    GetSymTable = "Commodities"
                Case enuSymbolType.enuSymbolTypeFuture ' 6
                    GetSymTable = "Futures"
                Case enuSymbolType.enuSymbolTypeForex ' 11
                    GetSymTable = "Futures"
                Case enuSymbolType.enuSymbolTypeFutureSpread ' 7
                    GetSymTable = "AllSpreads" 'Was Spreads48
                Case enuSymbolType.enuSymbolTypeFund ' 8
                    GetSymTable = "Funds"
                Case enuSymbolType.enuSymbolTypeOption ' 10
                    GetSymTable = "Options"
                Case Else
                    Err.Raise(vbObjectError, "GetSymTable", "Invalid symbol type.")
                    GetSymTable = ""
            End Select

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Known types get a label passed through TL; any other value produces an Unknown label
    ''' carrying the numeric type.
    ''' </summary>
    Public Shared Function ConvertSymbolTypeToString(ByVal nSymbolType As enuSymbolType) As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            Select Case nSymbolType
                Case enuSymbolType.enuSymbolTypeCommodity
                    ConvertSymbolTypeToString = TL("Commodity")
                Case enuSymbolType.enuSymbolTypeFund
                    ConvertSymbolTypeToString = TL("Fund")
                Case enuSymbolType.enuSymbolTypeFuture
                    ConvertSymbolTypeToString = TL("Future")
                Case enuSymbolType.enuSymbolTypeFutureSpread
                    ConvertSymbolTypeToString = TL("FutureSpread")
                Case enuSymbolType.enuSymbolTypeGroup ' Was: Groups
                    ConvertSymbolTypeToString = TL("Group")
                Case enuSymbolType.enuSymbolTypeIndex
                    ConvertSymbolTypeToString = TL("Index")
                Case enuSymbolType.enuSymbolTypeInvalid
                    ConvertSymbolTypeToString = TL("Invalid Symbol Type")
                Case enuSymbolType.enuSymbolTypeStock
                    ConvertSymbolTypeToString = TL("Stock")
                Case enuSymbolType.enuSymbolTypeStockSpread
                    ConvertSymbolTypeToString = TL("StockSpread")
                Case enuSymbolType.enuSymbolTypeOption
                    ConvertSymbolTypeToString = TL("Option")
                Case enuSymbolType.enuSymbolTypeComposite
                    ConvertSymbolTypeToString = TL("Composite")
                Case Else
                    ConvertSymbolTypeToString = "Unknown (" & nSymbolType & ")"
            End Select

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Finds a column by case-insensitive name with a linear scan of the recordset's fields and
    ''' returns its DAO type; a missing column throws.
    ''' </summary>
    <System.CLSCompliant(False)>
    Public Function DataType(ByVal rs As dao.Recordset, ByVal sField As String) As dao.DataTypeEnum

        Dim dExact As dao.Field

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            For Each dExact In rs.Fields
                If StrComp(dExact.Name, sField, vbTextCompare) = 0 Then
                    DataType = dExact.Type
                    Exit Function
                End If
            Next dExact
            Throw New Exception("DataType:Field " & sField & " Not found in collection")

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' bUseGlobal is fixed at False, so the early exit never runs and SetSymbolInternal is always
    ''' called with the given type preset. Afterwards the confirm list is sought on four key parts,
    ''' symbol, country, exchange and type, which is the only place mbInConfirmList can become True.
    ''' </summary>
    Public Sub INSSymbol_Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sClient As String) Implements INSSymbol.Initialize

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            'Purpose:  Initialize takes a stab at  trying to open the symbol this instance of
            '   CSymbol should represent.  If the globalsymbol is currently using the symbol, it
            '   is merely switched to point to the new symbol.  If it isn't in use and it is another
            '   type of selection it is opened.  If nothing is given, the globalsymbol is used.
            '   If nothing is given and globalsymbol isn't active, the instance is Reset and
            '   nothing initialized.
            Dim bUseGlobal As Boolean

            bUseGlobal = False

            If bUseGlobal And mbInDatabase And mbInFocusList And mbInConfirmList Then Exit Sub

            'If unable to use global, then open this symbol's unique database
            If Not bUseGlobal OrElse Not (mbInDatabase And mbInFocusList) Then
                SymType = nSymbolType
                SetSymbolInternal(sSymbol, sClient)
            End If

            ' The confirm list key uses the requested country, exchange and type, not the values
            ' resolved during the open.
            If mbFocusListOpen AndAlso Not (mrsConfirmList Is Nothing) AndAlso (Not bUseGlobal Or Not mbInConfirmList) Then
                mrsConfirmList.Seek("=", sSymbol, sCountry, sExchange, nSymbolType)
                mbInConfirmList = Not mrsConfirmList.NoMatch
            End If

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to QuerySymbol; this instance stays on its own symbol.
    ''' </summary>
    Private Function INSSymbol_GetSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sClient As String) As INSSymbol Implements INSSymbol.GetSymbol

        Dim oNewSymbol As INSSymbol = QuerySymbol(sSymbol, sCountry, sExchange, nSymbolType, sClient)
        If oNewSymbol Is Nothing Then Return Nothing
        Return oNewSymbol

    End Function

    ''' <summary>
    ''' Resolves the symbol with tDPSymbol as context, opens it in a new instance, and returns it
    ''' when it is in the confirm list or focus list. A failed resolution still proceeds if it
    ''' produced a valid type. When absent and bAdd is True, a confirm list row with the resolved
    ''' values is added through this instance's recordset and the new instance is initialized again
    ''' so its seek finds that row.
    ''' </summary>
    Private Function INSSymbol_GetConfirmSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, ByVal bAdd As Boolean, ByVal sClient As String) As INSSymbol Implements INSSymbol.GetConfirmSymbol
        Dim tCurrent As tSymbol
        Dim oCurrent As INSSymbol
        Dim oInitCheck As CSymbol

        'Resolve the given symbol.  Then do a lookup in the confirm list. If not there
        'optionally add it and return the symbol.
        If Not goOTProcessCallback.ResolveSymbolEx(sSymbol, sCountry, sExchange, nSymbolType, tDPSymbol, tCurrent) Then
            If tCurrent.nSymbolType = enuSymbolType.enuSymbolTypeInvalid Then Return Nothing
        End If
        ' A blank resolved symbol leaves nothing to open.
        If Trim(tCurrent.sSymbol) = "" Then Return Nothing

        oInitCheck = New CSymbol
        oCurrent = oInitCheck
        Call oCurrent.Initialize(tCurrent.sSymbol, tCurrent.sCountry, tCurrent.sExchange, tCurrent.nSymbolType, sClient)
        If oInitCheck.InConfirmList Or oInitCheck.InFocusList Then
            INSSymbol_GetConfirmSymbol = oCurrent
            Exit Function
        Else
            ' Without bAdd the probe instance is disposed, releasing its recordsets and symbol
            ' manager reference before Nothing is returned.
            If bAdd = False Then
                oInitCheck.Dispose()
                Return Nothing
            End If
            'Not there, add it
            If (mrsConfirmList Is Nothing) Then
                mrsConfirmList = goGlobals.gdbProfile.OpenRecordset("confirmlist", dao.RecordsetTypeEnum.dbOpenTable)
                mrsConfirmList.Index = "SymbolKey"
            End If

            ' The row carries exactly the four values the second Initialize seeks on, so that seek
            ' finds it.
            mrsConfirmList.AddNew()
            mrsConfirmList.Fields("Symbol").Value = tCurrent.sSymbol
            mrsConfirmList.Fields("Country").Value = tCurrent.sCountry
            mrsConfirmList.Fields("ExchangeName").Value = tCurrent.sExchange
            mrsConfirmList.Fields("Type").Value = tCurrent.nSymbolType
            mrsConfirmList.Update()

            Call oCurrent.Initialize(tCurrent.sSymbol, tCurrent.sCountry, tCurrent.sExchange, tCurrent.nSymbolType, sClient)
            INSSymbol_GetConfirmSymbol = oCurrent
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Closes recordsets and clears mbEditing without going through EndUpdate.
    ''' </summary>
    Private Sub INSSymbol_Dispose() Implements INSSymbol.Dispose

        CloseRecordsets()
        mbEditing = False

    End Sub

    Private Sub INSSymbol_BeginUpdate() Implements INSSymbol.BeginUpdate

        BeginUpdate()

    End Sub

    Private Sub INSSymbol_EndUpdate() Implements INSSymbol.EndUpdate

        EndUpdate()

    End Sub

    ''' <summary>
    ''' Returns the symbol as last opened; it stays blank when SetSymbolInternal could not resolve a
    ''' type.
    ''' </summary>
    Private ReadOnly Property INSSymbol_Symbol() As String Implements INSSymbol.Symbol
        Get
            INSSymbol_Symbol = msSymbol
        End Get
    End Property

    ReadOnly Property DisplaySymbol() As String Implements INSSymbol.DisplaySymbol
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                DisplaySymbol = msDisplaySymbol

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The INSSymbol property getters return values cached by SetCommonFields at open time and do
    ''' not reread the tables, so ReQuery is needed to see changes written by other instances.
    ''' </summary>
    Private ReadOnly Property INSSymbol_Name() As String Implements INSSymbol.Name
        Get
            INSSymbol_Name = msName
        End Get
    End Property

    ''' <summary>
    ''' Raw cached country, already filled with the default when blank by SetCommonFields; the
    ''' Country property applies the same fallback.
    ''' </summary>
    Private ReadOnly Property INSSymbol_Country() As String Implements INSSymbol.Country
        Get
            INSSymbol_Country = msCountry
        End Get
    End Property

    Private ReadOnly Property INSSymbol_Exchange() As String Implements INSSymbol.Exchange
        Get
            INSSymbol_Exchange = msExchange
        End Get
    End Property

    Private ReadOnly Property INSSymbol_MainExchange() As String Implements INSSymbol.MainExchange
        Get
            INSSymbol_MainExchange = msMainExchange
        End Get
    End Property

    Private ReadOnly Property INSSymbol_ExchangeAll() As String Implements INSSymbol.ExchangeAll
        Get
            INSSymbol_ExchangeAll = msExchangeAll
        End Get
    End Property

    Private ReadOnly Property INSSymbol_BrokerRoute() As String Implements INSSymbol.BrokerRoute
        Get
            INSSymbol_BrokerRoute = msBrokerRoute
        End Get
    End Property

    ''' <summary>
    ''' Delegates to the focus list callback with an empty third argument; the result does not
    ''' depend on this instance's state.
    ''' </summary>
    Private Function INSSymbol_SymbolExistsInFL(ByVal sSymbol As String, ByVal bAdd As Boolean) As Boolean Implements INSSymbol.SymbolExistsInFL
        Dim bNew As Boolean

        'Tests for the existence of a symbol in the focus list.
        'Returns true if a symbol exists, false otherwise. Will add the symbol if asked to.
        bNew = goOTProcessCallback.frmFocusListSymbolExists(sSymbol, bAdd, "")

        INSSymbol_SymbolExistsInFL = bNew

    End Function

    Private ReadOnly Property INSSymbol_SymbolType() As enuSymbolType Implements INSSymbol.SymbolType
        Get
            INSSymbol_SymbolType = mnSymbolType
        End Get
    End Property

    Private ReadOnly Property INSSymbol_TickSize() As Double Implements INSSymbol.TickSize
        Get
            INSSymbol_TickSize = mdTickSize
        End Get
    End Property

    Private ReadOnly Property INSSymbol_Commodity() As String Implements INSSymbol.Commodity
        Get
            INSSymbol_Commodity = msCommodity
        End Get
    End Property

    Private ReadOnly Property INSSymbol_Margin() As Double Implements INSSymbol.Margin
        Get
            INSSymbol_Margin = mdMargin
        End Get
    End Property

    Private ReadOnly Property INSSymbol_PriceFactor() As Double Implements INSSymbol.PriceFactor
        Get
            INSSymbol_PriceFactor = mdPriceFactor
        End Get
    End Property

    Private ReadOnly Property INSSymbol_LotSize() As Double Implements INSSymbol.LotSize
        Get
            INSSymbol_LotSize = mdLotSize
        End Get
    End Property

    Private ReadOnly Property INSSymbol_TypicalPrice() As Single Implements INSSymbol.TypicalPrice
        Get
            INSSymbol_TypicalPrice = mfTypicalPrice
        End Get
    End Property

    Private ReadOnly Property INSSymbol_FirstNoticeDate() As Date Implements INSSymbol.FirstNoticeDate
        Get
            INSSymbol_FirstNoticeDate = mdFirstNoticeDate
        End Get
    End Property

    Private ReadOnly Property INSSymbol_Pip() As Double Implements INSSymbol.Pip
        Get
            INSSymbol_Pip = mdPip
        End Get
    End Property

    Private ReadOnly Property INSSymbol_Spread() As Double Implements INSSymbol.Spread
        Get
            INSSymbol_Spread = mdSpread
        End Get
    End Property

    ''' <summary>
    ''' Conversion rate to the global currency from SetCommonFieldsForex: 1 for non-forex symbols
    ''' and base-currency pairs, 0 when no cross rate was found.
    ''' </summary>
    Private ReadOnly Property INSSymbol_CurrencyRate() As Double Implements INSSymbol.CurrencyRate
        Get
            INSSymbol_CurrencyRate = mdCurrencyRate
        End Get
    End Property

    Private ReadOnly Property INSSymbol_Leverage() As Double Implements INSSymbol.Leverage
        Get
            INSSymbol_Leverage = mdLeverage
        End Get
    End Property

    ''' <summary>
    ''' Base, counter or not present as decided by SetCommonFieldsForex; SetCommonFields does not
    ''' reset it for other types.
    ''' </summary>
    Private ReadOnly Property INSSymbol_GlobalCurrencyIndicator() As enuGlobalCurrencyIndicator Implements INSSymbol.GlobalCurrencyIndicator
        Get
            INSSymbol_GlobalCurrencyIndicator = mnCurrencyIndicator
        End Get
    End Property

    ''' <summary>
    ''' Confirm list fields are never considered through this entry point.
    ''' </summary>
    Private Function INSSymbol_FieldExists(ByVal sField As String, ByVal nType As enuFieldType) As Boolean Implements INSSymbol.FieldExists
        INSSymbol_FieldExists = FieldExists(sField, nType, False)
    End Function

    ''' <summary>
    ''' Raises when FieldExists fails, either because no store lists the field or because the first
    ''' store listing it holds a non-string column.
    ''' </summary>
    Private Function INSSymbol_GetString(ByVal sField As String) As String Implements INSSymbol.GetString

        If Not FieldExists(sField, enuFieldType.enuFieldTypeString, False) Then
            Log("INSSymbol_GetString: " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            Err.Raise(vbObjectError + 2000, "GetFieldString", "Field " & sField & " not found in the database.")
        End If
        INSSymbol_GetString = GetFieldString(sField)

    End Function

    ''' <summary>
    ''' The setters share one rule: a missing field is logged, and the write still goes ahead only
    ''' when the symbol is in both its table and the focus list; otherwise the call returns
    ''' silently.
    ''' </summary>
    Private Sub INSSymbol_SetString(ByVal sField As String, ByVal sValue As String) Implements INSSymbol.SetString

        If Not FieldExists(sField, enuFieldType.enuFieldTypeString, False) Then
            Log("INSSymbol_SetString: " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            If mbInDatabase And mbInFocusList Then
                Log(msSymbol & " - SetFieldString: Field " & sField & " not found in the database/focus list.")
            Else
                Exit Sub
            End If
        End If
        SetField(sField, sValue)

    End Sub

    ''' <summary>
    ''' Unlike the other getters, a missing long field is only logged and the read continues,
    ''' returning 0 from the default.
    ''' </summary>
    Private Function INSSymbol_GetLong(ByVal sField As String) As Integer Implements INSSymbol.GetLong

        If Not FieldExists(sField, enuFieldType.enuFieldTypeLong, False) Then
            Log("INSSymbol_GetInteger: " & msSymbol & ", " & msCountry & ", " & _
            msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & _
            ", " & mbInJoined & ", " & mbInPaths & ").")
        End If
        INSSymbol_GetLong = GetFieldInteger(sField)

    End Function

    Private Sub INSSymbol_SetLong(ByVal sField As String, ByVal lValue As Integer) Implements INSSymbol.SetLong

        If Not FieldExists(sField, enuFieldType.enuFieldTypeLong, False) Then
            Log("INSSymbol_SetInteger: Field=" & sField & ", " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            If mbInDatabase And mbInFocusList Then
                Log(msSymbol & " - SetFieldInteger: Field " & sField & " not found in the database/focus list.")
            Else
                Exit Sub
            End If
        End If

        SetField(sField, lValue)

    End Sub

    Private Function INSSymbol_GetDouble(ByVal sField As String) As Double Implements INSSymbol.GetDouble

        If Not FieldExists(sField, enuFieldType.enuFieldTypeDouble, False) Then
            Log("INSSymbol_GetDouble: " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            Err.Raise(vbObjectError + 2000, "GetFieldDouble", "Field " & sField & " not found in the database.")
        End If

        INSSymbol_GetDouble = GetFieldDouble(sField)

    End Function

    ''' <summary>
    ''' After the write the matching cached value is updated for MARGIN, PRICEFACTOR, LOTSIZE and
    ''' TYPICAL or TYPICALPRICE, so the properties reflect it without a reopen; other names leave
    ''' the cache unchanged until ReQuery.
    ''' </summary>
    Private Sub INSSymbol_SetDouble(ByVal sField As String, ByVal dValue As Double) Implements INSSymbol.SetDouble

        If Not FieldExists(sField, enuFieldType.enuFieldTypeDouble, False) Then
            Log("INSSymbol_SetDouble: " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            If mbInDatabase And mbInFocusList Then
                Log(msSymbol & " - SetFieldDouble: Field " & sField & " not found in the database/focus list.")
            Else
                Exit Sub
            End If
        End If
        SetField(sField, dValue)
        Select Case sField.ToUpper
            Case "MARGIN"
                mdMargin = dValue
            Case "PRICEFACTOR"
                mdPriceFactor = dValue
            Case "LOTSIZE"
                mdLotSize = dValue
            Case "TYPICALPRICE", "TYPICAL"
                mfTypicalPrice = dValue
        End Select

    End Sub

    ''' <summary>
    ''' bConfirm lets the existence check fall through to the confirm list. The value comes from the
    ''' normal stores when the symbol is in the focus list or bConfirm is False, and from the
    ''' confirm list row otherwise.
    ''' </summary>
    Private Function INSSymbol_GetDate(ByVal sField As String, ByVal bConfirm As Boolean) As Date Implements INSSymbol.GetDate

        If Not FieldExists(sField, enuFieldType.enuFieldTypeDate, bConfirm) Then
            Log("INSSymbol_GetDate: " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            Err.Raise(vbObjectError + 2000, "GetFieldDate", "Field " & sField & " not found in the database.")
        End If
        If mbInFocusList Or Not bConfirm Then
            INSSymbol_GetDate = GetFieldDate(sField)
        Else
            'Check confirm list if necessary
            INSSymbol_GetDate = GetConfirmFieldDate(sField)
        End If

    End Function

    ''' <summary>
    ''' With the symbol in the focus list the date goes through SetField to every store; otherwise
    ''' it is written only to the confirm list, and only when bConfirm is set and the symbol is
    ''' there. A symbol only in its table with bConfirm False therefore gets no write.
    ''' </summary>
    Private Sub INSSymbol_SetDate(ByVal sField As String, ByVal bConfirm As Boolean, ByVal dValue As Date) Implements INSSymbol.SetDate

        If Not FieldExists(sField, enuFieldType.enuFieldTypeDate, bConfirm) Then
            Log("INSSymbol_SetDate: " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            If mbInDatabase And mbInFocusList Then
                Log(msSymbol & " - SetFieldDate: Field " & sField & " not found in the database/focus list.")
            Else
                Exit Sub
            End If
        End If
        If mbInFocusList Then
            SetField(sField, dValue)
        Else
            If bConfirm And mbInConfirmList Then
                SetConfirmField(sField, dValue)
            End If
        End If

    End Sub

    Private Function INSSymbol_GetBoolean(ByVal sField As String) As Boolean Implements INSSymbol.GetBoolean

        If Not FieldExists(sField, enuFieldType.enuFieldTypeBoolean, False) Then
            Log("INSSymbol_GetBoolean: " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            Err.Raise(vbObjectError + 2000, "GetFieldBoolean", "Field " & sField & " not found in the database.")
        End If
        INSSymbol_GetBoolean = GetFieldBoolean(sField)

    End Function

    Private Sub INSSymbol_SetBoolean(ByVal sField As String, ByVal bValue As Boolean) Implements INSSymbol.SetBoolean

        If Not FieldExists(sField, enuFieldType.enuFieldTypeBoolean, False) Then
            Log("INSSymbol_SetBoolean: " & msSymbol & ", " & msCountry & ", " & msExchange & ", " & mnSymbolType & ", " & mbInFocusList & ", " & mbInDatabase & ", " & mbInJoined & ", " & mbInPaths & ").")
            If mbInDatabase And mbInFocusList Then
                Log(msSymbol & " - SetFieldBoolean: Field " & sField & " not found in the database/focus list.")
            Else
                Exit Sub
            End If
        End If

        SetField(sField, bValue)

    End Sub

    ReadOnly Property Symbol() As String
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                Symbol = msSymbol

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    Friend ReadOnly Property Client() As String
        Get
            Client = msClient
        End Get
    End Property

    ''' <summary>
    ''' A case-insensitive match with the current symbol returns at once, so repeated assignment is
    ''' cheap but never refreshes; ReQuery forces a reopen.
    ''' </summary>
    Public Sub SetSymbol(ByVal sSymbol As String, ByVal sClient As String)

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            ' Overridden for repetitive assignments of Global Symbols (or multiple module access)
            '   to the same symbol.
            If StrComp(sSymbol, msSymbol, vbTextCompare) = 0 Then Exit Sub
            SetSymbolInternal(sSymbol, sClient)
        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Sub

    ReadOnly Property Country() As String
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                If msCountry = "" Then
                    Country = goTradePeriodMgr.DefaultCountry
                Else
                    Country = msCountry
                End If

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ReadOnly Property Exchange() As String
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                If msExchange = "" Then
                    Exchange = goTradePeriodMgr.DefaultExchange
                Else
                    Exchange = msExchange
                End If

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Setting the type arms the one-shot preset consumed by the next SetSymbolInternal; reading
    ''' returns the resolved type.
    ''' </summary>
    Property SymType() As enuSymbolType
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                SymType = mnSymbolType

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
        Set(ByVal nType As enuSymbolType)
            mnSymbolType = nType
            mbTypeSet = True
        End Set
    End Property

    ReadOnly Property EarningsDate() As Date
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                EarningsDate = mdEarningsDate

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ReadOnly Property ConsensusEstimate() As Single
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                ConsensusEstimate = mfConsensusEstimate

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The membership properties report the flags from the last open or requery, not the live
    ''' tables.
    ''' </summary>
    ReadOnly Property InFocusList() As Boolean Implements INSSymbol.InFocusList
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                InFocusList = mbInFocusList

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ReadOnly Property InConfirmList() As Boolean
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                InConfirmList = mbInConfirmList

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ReadOnly Property InDatabase() As Boolean
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                InDatabase = mbInDatabase

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ReadOnly Property InJoined() As Boolean
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                InJoined = mbInJoined

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ReadOnly Property InPaths() As Boolean
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                InPaths = mbInPaths

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ReadOnly Property SymTable() As String
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                SymTable = msTable

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Exposes the live symbols-table recordset; it is Nothing until a symbol with a resolved type
    ''' has been opened, and it is replaced on every reopen.
    ''' </summary>
    ReadOnly Property rsDatabase() As dao.Recordset
        Get

            Dim strTraceInfoForNativeException As String = String.Empty
            Try
                rsDatabase = mrsDatabase

            Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Focus list first: when the symbol is there and the list names the field, that value wins. A
    ''' deleted focus list record is logged and the read falls through to GetDBField; any other COM
    ''' error is rethrown to the outer handler.
    ''' </summary>
    Public Function GetField(ByVal sField As String, ByVal nFieldType As dao.DataTypeEnum) As Object

        Dim sFields As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            sFields = "|" & UCase(sField) & "|"

            If mbInFocusList AndAlso (InStr(msFocusListFields, sFields) <> 0) Then
                Try
                    'In case the current record has been deleted ...
                    GetField = ConvertNull(mrsFocusList, sField, nFieldType)
                    Exit Function
                Catch ex As System.Runtime.InteropServices.COMException
                    If ex.ErrorCode = -2146825121 Then
                        Log("{0} - CSymbol.GetField({1}) (Focus List): Record deleted error - {2} (handled).", msSymbol, sField, ex.ErrorCode)
                    Else
                        Throw
                    End If
                End Try
            End If

            GetField = GetDBField(sField, nFieldType)

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Starts from the type default and tries the database table, then the joined Commodities row,
    ''' then RPaths, returning from the first that lists the field. The Path field skips the first
    ''' two, so it can only come from RPaths. A deleted record in one store is logged and the next
    ''' store is tried.
    ''' </summary>
    Public Function GetDBField(ByVal sField As String, ByVal nFieldType As dao.DataTypeEnum) As Object

        Dim sFields As String

        Dim strTraceInfoForNativeException As String = String.Empty
        Try
            GetDBField = GetDefaultFieldValue(nFieldType)

            sFields = "|" & UCase(sField) & "|"

            If sFields <> "|PATH|" Then
                If InDatabase AndAlso (InStr(msDatabaseFields, sFields) <> 0) Then
                    Try
                        ' In case the record has been deleted
                        GetDBField = ConvertNull(mrsDatabase, sField, nFieldType)
                        ' Commodity values are returned trimmed; SetCommonFieldsForex relies on
                        ' the length and character positions of this value.
                        If StrComp(sField, "Commodity", vbTextCompare) = 0 Then GetDBField = Trim(GetDBField)
                        Exit Function
                    Catch ex As System.Runtime.InteropServices.COMException
                        If ex.ErrorCode = -2146825121 Then
                            Log("{0} - CSymbol.GetDBField({1}) (Symbols32): Record deleted error - {2} (handled).", msSymbol, sField, ex.ErrorCode)
                        Else
                            Throw
                        End If
                    End Try
                End If

                If InJoined AndAlso (InStr(msJoinedFields, sFields) <> 0) Then
                    Try
                        ' In case the record has been deleted
                        GetDBField = ConvertNull(mrsJoined, sField, nFieldType)
                        Exit Function
                    Catch ex As System.Runtime.InteropServices.COMException
                        If ex.ErrorCode = -2146825121 Then
                            Log("{0} - CSymbol.GetDBField({1}) (Joined): Record deleted error - {2} (handled).", msSymbol, sField, ex.ErrorCode)
                        Else
                            Throw
                        End If
                    End Try
                End If
            End If

            If InPaths AndAlso (InStr(msPathsFields, sFields) <> 0) Then
                Try
                    ' In case the record has been deleted
                    GetDBField = ConvertNull(mrsPaths, sField, nFieldType)
                    If UCase(sField) = "PATH" Then
                        ' A non-empty path whose RPaths index is negative gets goGlobals.SymbolDir
                        ' prepended; paths with a zero or positive index are returned as stored.
                        If CStr(GetDBField) <> "" And CInt(ConvertNull(mrsPaths, "index", nFieldType)) < 0 Then GetDBField = goGlobals.SymbolDir & CStr(GetDBField) '.path should hold the name of the file only.
                    End If
                    Exit Function
                Catch ex As System.Runtime.InteropServices.COMException
                    If ex.ErrorCode = -2146825121 Then
                        Log("{0} - CSymbol.GetDBField({1}) (Paths): Record deleted error - {2} (handled).", msSymbol, sField, ex.ErrorCode)
                    Else
                        Throw
                    End If
                End Try
            End If

        Catch ex As System.Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strTraceInfoForNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strTraceInfoForNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Defaults used for null, missing or unreadable fields: empty string for text, a fixed date
    ''' literal for dates, zeros for numbers, False for booleans and Nothing for long binary; any
    ''' other DAO type gets integer 0.
    ''' </summary>
    Private Function GetDefaultFieldValue(ByVal nFieldType As dao.DataTypeEnum) As Object
        Select Case nFieldType
            Case dao.DataTypeEnum.dbText, dao.DataTypeEnum.dbMemo, dao.DataTypeEnum.dbChar
                GetDefaultFieldValue = ""
            Case dao.DataTypeEnum.dbDate
                GetDefaultFieldValue = #1/1/1900#
            Case dao.DataTypeEnum.dbSingle
                GetDefaultFieldValue = 0.0!
            Case dao.DataTypeEnum.dbCurrency, dao.DataTypeEnum.dbDouble
                GetDefaultFieldValue = 0.0#
            Case dao.DataTypeEnum.dbLongBinary
                GetDefaultFieldValue = Nothing
            Case dao.DataTypeEnum.dbBoolean
                GetDefaultFieldValue = False
            Case dao.DataTypeEnum.dbByte, dao.DataTypeEnum.dbInteger, dao.DataTypeEnum.dbLong
                GetDefaultFieldValue = 0
            Case Else
                GetDefaultFieldValue = 0
        End Select
    End Function

    ''' <summary>
    ''' Looks up the rate between the global currency and the pair's second currency. It tries the
    ''' Close of the global-first pair in Futures, the inverted Close of the reverse pair, then the
    ''' Typical of the same two pairs in Commodities, stopping at the first nonzero value. Example:
    ''' for EURJPY with USD it looks for USDJPY, then JPYUSD; a JPYUSD close of 0.008 gives 1/0.008
    ''' = 125.
    ''' </summary>
    Private Sub SetExchangeRate(ByVal dbSymbols As dao.Database, ByVal sCommodity As String, ByVal sGlobalCurrency As String)
        If Len(sCommodity) < 6 Then Exit Sub 'Check for currency issue id.

        Dim rsCurrency As dao.Recordset
        Dim sQuery As String

        'Get exchange rate from 864X: crossquotes.
        sQuery = sGlobalCurrency & sCommodity.Substring(3, 3)
        ' Only the first Close is read, so forward-only, read-only recordsets suffice; the code is
        ' passed through SQLFixup before being embedded in the SQL.
        rsCurrency = dbSymbols.OpenRecordset("SELECT [Close] FROM [Futures] WHERE [Commodity]='" & SQLFixup(sQuery) & "'", dao.RecordsetTypeEnum.dbOpenForwardOnly, dao.RecordsetOptionEnum.dbReadOnly)
        If Not (rsCurrency.EOF) Then mdCurrencyRate = System.Math.Round(CSng(ScreenForNull(rsCurrency.Fields("Close").Value, 0)), 6)

        'Get reverse exchange rate if not found.
        If mdCurrencyRate = 0 Then
            rsCurrency.Close()
            sQuery = sCommodity.Substring(3, 3) & sGlobalCurrency
            rsCurrency = dbSymbols.OpenRecordset("SELECT [Close] FROM [Futures] WHERE [Commodity]='" & SQLFixup(sQuery) & "'", dao.RecordsetTypeEnum.dbOpenForwardOnly, dao.RecordsetOptionEnum.dbReadOnly)
            If Not rsCurrency.EOF Then
                mdCurrencyRate = System.Math.Round(CSng(ScreenForNull(rsCurrency.Fields("Close").Value, 0)), 6)
                ' The reverse pair quotes the other direction, so its value is inverted; a zero
                ' close stays zero and skips the division.
                If mdCurrencyRate <> 0 Then mdCurrencyRate = System.Math.Round(1 / mdCurrencyRate, 6)
            Else
                mdCurrencyRate = 0
            End If
        End If

        'Get exchange rate from commodities if none found in futures.
        rsCurrency.Close()

        ' Commodities are consulted only when both Futures lookups left the rate at zero.
        If mdCurrencyRate = 0 Then
            sQuery = sGlobalCurrency & sCommodity.Substring(3, 3)
            rsCurrency = dbSymbols.OpenRecordset("SELECT [Typical] FROM [Commodities] WHERE [Commodity]='" & SQLFixup(sQuery) & "'", dao.RecordsetTypeEnum.dbOpenForwardOnly, dao.RecordsetOptionEnum.dbReadOnly)
            If Not rsCurrency.EOF Then mdCurrencyRate = System.Math.Round(CSng(ScreenForNull(rsCurrency.Fields("Typical").Value, 0)), 6)
            If mdCurrencyRate = 0 Then

                'Get reverse exchange rate again if not found.
                rsCurrency.Close()
                sQuery = sCommodity.Substring(3, 3) & sGlobalCurrency
                rsCurrency = dbSymbols.OpenRecordset("SELECT [Typical] FROM [Commodities] WHERE [Commodity]='" & SQLFixup(sQuery) & "'", dao.RecordsetTypeEnum.dbOpenForwardOnly, dao.RecordsetOptionEnum.dbReadOnly)
                If Not rsCurrency.EOF Then
                    mdCurrencyRate = System.Math.Round(CSng(ScreenForNull(rsCurrency.Fields("Typical").Value, 0)), 6)
                    If mdCurrencyRate <> 0 Then mdCurrencyRate = System.Math.Round(1 / mdCurrencyRate, 6)
                End If
            End If
            rsCurrency.Close()
        End If
    End Sub
End Class
