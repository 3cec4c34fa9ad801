' Helpers on CProfile that serialize indicator column settings to and from a small XML fragment,
' copy parameter values into an indicator, resolve periods and their base periods, validate new
' profile names and cache dynamic scan symbol lists. BuildIndicatorColumnSettings writes the root
' element and hands the nested parameter list to AddIndicatorParameters, and
' ReadIndicatorColumnSettings parses that same shape back into parallel arrays. The period helpers
' share the global goVote collection; when it is absent they fall back to a daily base with
' compression 1. Most methods run their body inside a Try whose exception filter calls
' FilterNativeException and then LogError, so a caught failure makes a function return its type's
' default value. Dynamic scan symbols are cached per list name in mcolDynamicScanSymbols and
' reloaded only when the list's last-run date changes.
Imports System.Xml
Imports System.Runtime.InteropServices
Imports DrasaDex

Partial Public Class CProfile
    Implements IWorld
    ''=====================================================================================
    ''Begin Global Methods
    Public Shared Function CreateIndicatorObject(ByVal oIndicator As CIndicatorBase, ByVal nNumParameters As Integer, ByVal anParameterType As enuParamType(), ByVal afParameterSingle() As Single, ByVal asParameterString() As String) As CIndicatorBase ''Create indicator object and fill basic parameters
        Dim sMsg As String = String.Empty
        Dim i As Integer

        Try
            ' A missing indicator yields Nothing with nothing copied.
            If oIndicator Is Nothing Then Return Nothing

            With oIndicator

                ' The loop count comes from the indicator's own NumParameters, not from
                ' nNumParameters, so the three arrays must hold at least that many entries. The
                ' type of each entry decides whether the string or the Single array supplies its
                ' value, and the unused array's entry at that index is ignored.
                For i = 0 To .NumParameters - 1
                    If anParameterType(i) = enuParamType.enuParamTypeString Then
                        .ParameterValueString(i) = asParameterString(i)
                    Else
                        .ParameterValue(i) = afParameterSingle(i)
                    End If
                Next i

            End With

            ' Reached only when the copy loop finishes, so a caught exception leaves the function
            ' returning Nothing.
            CreateIndicatorObject = oIndicator

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    ' An indicator column's settings: <Indicator enabled library class label compact> with its <Parameters>.
    Public Shared Function BuildIndicatorColumnSettings(ByVal bEnabled As Boolean, ByVal sLibraryIdentifier As String, ByVal sClassIdentifier As String, ByVal sLabel As String,
                ByVal nNumParameters As Integer, ByVal asParameterName() As String, ByVal anParameterType() As enuParamType,
                ByVal afParameterSingle() As Single, ByVal asParameterString() As String, ByVal bCompactResult As Boolean) As String
        Dim oText As New IO.StringWriter
        Dim xmlWriter As New Xml.XmlTextWriter(oText)
        xmlWriter.WriteStartElement("Indicator")
        ' CStr on a Boolean writes "True" or "False", which CBool in ReadIndicatorColumnSettings
        ' parses back.
        xmlWriter.WriteAttributeString("enabled", CStr(bEnabled))
        xmlWriter.WriteAttributeString("library", sLibraryIdentifier)
        xmlWriter.WriteAttributeString("class", sClassIdentifier)
        xmlWriter.WriteAttributeString("label", sLabel)
        xmlWriter.WriteAttributeString("compact", CStr(bCompactResult))
        ' Parameters are nested inside Indicator, so they must be written before the Indicator
        ' element is closed below.
        AddIndicatorParameters(xmlWriter, nNumParameters, asParameterName, anParameterType, afParameterSingle, asParameterString)
        xmlWriter.WriteEndElement()
        ' The writer is never flushed or closed here, so the text is read straight from the
        ' underlying StringWriter once the end element has been written.
        Return oText.ToString()
    End Function

    ' Reads what BuildIndicatorColumnSettings wrote; False when sSettings is none.
    Public Shared Function ReadIndicatorColumnSettings(ByVal sSettings As String, ByRef bEnabled As Boolean, ByRef sLibraryIdentifier As String, ByRef sClassIdentifier As String,
                ByRef sLabel As String, ByRef nNumParameters As Integer, ByRef asParameterName() As String, ByRef anParameterType() As enuParamType,
                ByRef afParameterSingle() As Single, ByRef asParameterString() As String, ByRef bCompactResult As Boolean) As Boolean
        Dim oDoc As New XmlDocument
        Try
            oDoc.LoadXml(sSettings)
        Catch ex As XmlException
            ' Malformed XML becomes a False result instead of an exception. Every ByRef argument
            ' keeps its prior value, because nothing has been assigned yet.
            Return False
        End Try
        Dim oRoot As XmlElement = oDoc.DocumentElement
        ' An empty document or any root other than Indicator is rejected before any output
        ' argument is written.
        If oRoot Is Nothing OrElse oRoot.Name <> "Indicator" Then Return False
        bEnabled = CBool(oRoot.GetAttribute("enabled"))
        sLibraryIdentifier = oRoot.GetAttribute("library")
        sClassIdentifier = oRoot.GetAttribute("class")
        sLabel = oRoot.GetAttribute("label")
        bCompactResult = CBool(oRoot.GetAttribute("compact"))
        ' Only Parameter children of a Parameters child of the root are matched, which is the
        ' layout AddIndicatorParameters writes.
        Dim colParams As XmlNodeList = oRoot.SelectNodes("Parameters/Parameter")
        nNumParameters = colParams.Count
        ' With zero Parameter nodes the upper bound is -1, which gives four empty arrays rather
        ' than Nothing.
        ReDim asParameterName(nNumParameters - 1), anParameterType(nNumParameters - 1), afParameterSingle(nNumParameters - 1), asParameterString(nNumParameters - 1)
        For i As Integer = 0 To nNumParameters - 1
            Dim oParam As XmlElement = CType(colParams(i), XmlElement)
            asParameterName(i) = oParam.GetAttribute("name")
            ' The type attribute holds the enum's integer value, so it is read as an integer first
            ' and then cast. For example, a stored "3" becomes the enuParamType member whose value
            ' is 3.
            anParameterType(i) = CType(CInt(oParam.GetAttribute("type")), enuParamType)
            If anParameterType(i) = enuParamType.enuParamTypeString Then
                asParameterString(i) = oParam.GetAttribute("value")
            Else
                ' CSng parses with the current culture, matching Single.ToString in
                ' AddIndicatorParameters, so values round-trip when both run under the same
                ' culture. For a string parameter the Single entry is left at 0, and for a numeric
                ' one the string entry is left as Nothing.
                afParameterSingle(i) = CSng(oParam.GetAttribute("value"))
            End If
        Next
        Return True
    End Function

    Private Shared Sub AddIndicatorParameters(ByRef xmlOmniScript As Xml.XmlTextWriter, _
                ByVal nNumParameters As Integer, ByVal asParameterName() As String, ByVal anParameterType() As enuParamType, _
                ByVal afParameterSingle() As Single, ByVal asParameterString() As String)
        Dim i As Integer

        With xmlOmniScript
            ' The Parameters wrapper is written even when nNumParameters is 0, so the reader
            ' always finds the element and just counts no children.
            .WriteStartElement("Parameters")
            For i = 0 To nNumParameters - 1
                .WriteStartElement("Parameter")
                .WriteAttributeString("name", asParameterName(i))
                ' Storing the enum as its integer keeps the XML independent of member names. The
                ' reader relies on this when it converts with CInt.
                .WriteAttributeString("type", CInt(anParameterType(i)).ToString)
                If anParameterType(i) = enuParamType.enuParamTypeString Then
                    .WriteAttributeString("value", asParameterString(i))
                Else
                    ' Numeric values go through Single.ToString, which formats with the current
                    ' culture.
                    .WriteAttributeString("value", afParameterSingle(i).ToString)
                End If
                .WriteEndElement()
            Next i

            ' This closes only Parameters. The caller still has to close its own enclosing
            ' element.
            .WriteEndElement()
        End With
    End Sub
    ''End Global Methods
    ''=====================================================================================

    ''=====================================================================================
    ''Begin Local Methods
    Public Function GetIndicatorNamesFromConfig(ByRef aoColIndicatorNames As SortedList) As Integer
        Dim sMsg As String = String.Empty
        Dim oRS As dao.Recordset
        Dim sSQL As String
        Dim nIndex As Integer

        Try
            nIndex = 0

            ' Keys restart at 0 on every call and SortedList.Add rejects a key that is already
            ' present, so a list passed in must not already hold integer keys from 0 upward.
            If aoColIndicatorNames Is Nothing Then aoColIndicatorNames = New SortedList
            ' The symbol type is used as a prefix to pick the flag columns. For example, a prefix
            ' of X tests [XFL] and [XFLEasy], and a row qualifies when either of them is non-null
            ' and positive.
            sSQL = "SELECT * From [Columns] WHERE [Class]='I' " & _
                    "AND (([" & msSymbolType & "FL] IS NOT NULL AND [" & msSymbolType & _
                    "FL] > 0) OR ([" & msSymbolType & "FLEasy] IS NOT NULL AND [" & msSymbolType & "FLEasy] > 0))"

            ' Global scope reads the column definitions from the config database, and otherwise
            ' they come from the profile database.
            If goProfile.GlobalScope Then
                oRS = goGlobals.gdbConfig.OpenRecordset(sSQL)
            Else
                oRS = goGlobals.gdbProfile.OpenRecordset(sSQL)
            End If

            Do While Not oRS.EOF
                aoColIndicatorNames.Add(nIndex, CStr(oRS.Fields("Column").Value).ToUpper())
                nIndex = nIndex + 1
                oRS.MoveNext()
            Loop
            oRS.Close()

            GetIndicatorNamesFromConfig = nIndex

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    ''' <summary>
    ''' Always reports the symbol list as editable.
    ''' </summary>
    Public Function IsSymbolsListEditable() As Boolean Implements IWorld.IsSymbolsListEditable
        Dim sMsg As String = String.Empty

        Try
            Return True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    Public Shared Sub GetBasePeriodicity(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef nBasePeriodicity As enuPeriodicity, _
        ByRef nBaseCompression As Short, ByRef sParameters As String)
        Dim sMsg As String = String.Empty
        Dim oPeriod As CPeriod
        Dim i As Integer

        Try
            ' The outputs are set to their defaults first, so every early exit below still leaves
            ' a daily base with compression 1 and no parameters.
            sParameters = String.Empty
            nBasePeriodicity = enuPeriodicity.enuPeriodDaily
            nBaseCompression = 1

            If goVote Is Nothing Then Exit Sub

            ' Linear search for the first period whose periodicity and compression both match the
            ' request.
            For i = 0 To goVote.NumPeriods - 1
                If nPeriodicity = goVote(i).Periodicity AndAlso nCompression = goVote(i).Compression Then
                    oPeriod = goVote(i)
                    Exit For
                End If
            Next i
            If oPeriod Is Nothing Then
                Exit Sub
            Else
                ' A stored base periodicity of 0 is reported as ticks with compression 1 instead
                ' of the period's own base values.
                If oPeriod.BasePeriodicity = 0 Then
                    nBasePeriodicity = enuPeriodicity.enuPeriodTicks
                    nBaseCompression = 1
                Else
                    nBasePeriodicity = oPeriod.BasePeriodicity
                    nBaseCompression = oPeriod.BaseCompression
                End If
                sParameters = oPeriod.Parameters
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    <Obsolete("Use static period of CProfile directly. This method is only used from VB60!")> _
    Public Function GetPeriodVB6(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriod
        Dim sMsg As String = String.Empty

        Try
            ' Thin instance wrapper that forwards to the shared GetPeriod.
            Return GetPeriod(nPeriodicity, nCompression)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    Public Shared Function GetPeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriod
        Dim sMsg As String = String.Empty

        Try
            If goVote Is Nothing Then
                ' Without a period collection, a new CPeriod is built for the request with the
                ' same daily, compression 1 base that GetBasePeriodicity falls back to.
                Return New CPeriod(nPeriodicity, nCompression, enuPeriodicity.enuPeriodDaily, 1, String.Empty)
            Else
                Return goVote(nPeriodicity, nCompression)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    Public Shared Function PeriodExists(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
        Dim sMsg As String = String.Empty

        Try
            ' No data server means no period can be loaded, so the answer is False.
            If goIDataServer Is Nothing Then Return False

            Return goIDataServer.PCLoadedEx(nPeriodicity, nCompression)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    Public Shared Function GetPeriodDescription(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
        Dim sMsg As String = String.Empty
        Dim sDesc As String

        Try
            ' The description always comes from the period that GetPeriod resolves, including the
            ' fallback period built when goVote is absent.
            sDesc = GetPeriod(nPeriodicity, nCompression).Description
            Return sDesc

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    Public Shared Function GetDefaultTP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC
        Dim sMsg As String = String.Empty
        Dim nBaseCompression As Short
        Dim nBasePeriodicity As enuPeriodicity

        Try
            ' Time-based periods other than daily serve as their own base. Daily and
            ' non-time-based periods are mapped through the period collection instead. For
            ' example, a daily request with no matching entry resolves to daily, compression 1.
            If CPeriod.IsTimeBased(nPeriodicity) AndAlso nPeriodicity <> enuPeriodicity.enuPeriodDaily Then
                nBasePeriodicity = nPeriodicity
                nBaseCompression = nCompression
            Else
                ' Nothing is passed for the parameters argument because only the base periodicity
                ' and compression are needed here.
                Call GetBasePeriodicity(nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, Nothing)
            End If

            ' The trade period manager is indexed by the resolved base, not by the requested
            ' period.
            Return goTradePeriodMgr(nBasePeriodicity, nBaseCompression)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function

    ''' <summary>
    ''' Checks the name in a fixed order and returns False at the first failure after showing one
    ''' message box: empty, too long, leading underscore, an existing profile file, and finally
    ''' invalid file-name characters.
    ''' </summary>
    Public Shared Function ValidateProfileName(ByVal sProfileName As String) As Boolean
        Dim sMsg As String = String.Empty
        Dim achArray() As Char
        Dim sChars As String
        Dim i As Integer
        Dim j As Integer

        Try
            If sProfileName.Length = 0 Then
                MsgBox(TL("Please enter a profile name."), _
                    MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                    TL("Invalid profile name"))
                Return False
            End If

            If sProfileName.Length > MAX_PROFILE_LEN Then
                MsgBox(TL("The profile name is too long. The maximum length is %1 characters.", MAX_PROFILE_LEN), _
                    MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                    TL("Invalid profile name"))
                Return False
            End If

            If sProfileName.StartsWith("_") Then
                MsgBox(TL("Profile you create cannot begine with an '_' character!"), _
                    MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                    TL("Invalid profile name"))
                Return False
            End If

            ' An existing profile is detected by looking for the file AppPath\PROFILES\<name>.otp.
            If IO.File.Exists(String.Concat(AppPath, "\PROFILES\", sProfileName, ".otp")) Then
                MsgBox(TL("A profile by that name already exists. Please select a different profile name."), _
                    MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                    TL("Profile already exists!"))
                Return False
            End If


            ' Each invalid file-name character is tested in turn. On Windows, for example, "A:B"
            ' fails on the colon.
            achArray = IO.Path.GetInvalidFileNameChars
            For i = 0 To achArray.Length - 1
                If sProfileName.Contains(CStr(achArray(i))) Then
                    sChars = ""
                    For j = 0 To achArray.Length - 1
                        ' Control characters are left out of the message, so the user sees only
                        ' the printable invalid characters, separated by spaces.
                        If Char.IsControl(achArray(j)) = False Then
                            sChars = String.Concat(sChars, CStr(achArray(j)), " ")
                        End If
                    Next
                    MsgBox(TL("The profile name cannot contain any of the following characters:\n\t\t%1", sChars), _
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                           TL("Invalid characters in profile!"))
                    Return False
                End If
            Next
            Return True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Function
    ''End Local Methods
    ''=====================================================================================

    Private Class CDynamicScanSymbols
        ''' <summary>
        ''' The list's last-run date at the time of the most recent load. LoadDynamicScanSymbols
        ''' compares it with the current date to decide whether to reload.
        ''' </summary>
        Public LastRun As Date
        Public Symbols As HashSet(Of String)
        Public SymbolsByDate As Dictionary(Of Date, HashSet(Of String))
        Public List As String

        Public Sub New(sList As String)
            List = sList
            SymbolsByDate = New Dictionary(Of Date, HashSet(Of String))
            ' Both the union and each per-date set compare symbols case-insensitively under the
            ' current culture, so differently cased spellings of the same symbol count once.
            Symbols = New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)
        End Sub

        Public Sub LoadSymbols(dbProfile As dao.Database)
            Dim oSymbols As HashSet(Of String)
            Dim sSymbol As String
            Dim oRS As dao.Recordset

            ' Both collections are cleared in place rather than replaced, so a dictionary
            ' reference a caller already holds sees the reloaded contents.
            SymbolsByDate.Clear()
            Symbols.Clear()

            ' The list name is passed through SQLFixup before it is embedded in the quoted SQL
            ' literal.
            oRS = dbProfile.OpenRecordset(String.Format("SELECT [Symbol],[Date] FROM [DynamicScanSymbols] WHERE [List]='{0}'", SQLFixup(List)))
            Try
                Do While Not oRS.EOF
                    ' A date's set is created the first time a row with that date appears, and
                    ' later rows for the same date join it.
                    If Not SymbolsByDate.TryGetValue(CDate(oRS.Fields("Date").Value), oSymbols) Then
                        oSymbols = New HashSet(Of String)(StringComparer.CurrentCultureIgnoreCase)
                        SymbolsByDate.Add(CDate(oRS.Fields("Date").Value), oSymbols)
                    End If

                    sSymbol = CStr(oRS.Fields("Symbol").Value)
                    oSymbols.Add(sSymbol)
                    If Not Symbols.Contains(sSymbol) Then Symbols.Add(sSymbol)
                    oRS.MoveNext()
                Loop
            Finally
                ' The recordset is closed in Finally, so it is released even when reading a row
                ' throws.
                oRS.Close()
            End Try
        End Sub
    End Class

    Private Function LoadDynamicScanSymbols(ByVal sList As String) As Dictionary(Of Date, HashSet(Of String))
        Dim oDSSymbols As CDynamicScanSymbols
        Dim dLastRun As Date


        ' On the first request for a list, an entry is created, stamped with the current last-run
        ' date, loaded from the profile database and added to the cache.
        If Not mcolDynamicScanSymbols.TryGetValue(sList, oDSSymbols) Then
            ''If not in cache, create new entry and load symbols
            oDSSymbols = New CDynamicScanSymbols(sList)
            oDSSymbols.LastRun = DynamicScanLastRunDate(sList)
            oDSSymbols.LoadSymbols(goGlobals.gdbProfile)
            mcolDynamicScanSymbols.Add(sList, oDSSymbols)
        Else
            ''Check to see if we need to reload
            dLastRun = DynamicScanLastRunDate(sList)
            ' Later requests reload only when the stored last-run date differs from the current
            ' one. The cached entry object is kept and its collections are refilled.
            If oDSSymbols.LastRun <> dLastRun Then
                ''Reload
                oDSSymbols.LoadSymbols(goGlobals.gdbProfile)
                oDSSymbols.LastRun = dLastRun
            End If
        End If

        ' The same dictionary instance is returned on every call for a list, so a later reload
        ' changes what earlier callers see.
        Return oDSSymbols.SymbolsByDate
    End Function
End Class
