' Keeps a named signal-rank definition (longs and shorts formulas, sort directions and a set of
' named conditions) and stores it as an XML file. Load rebuilds the definition from the file and
' picks a condition subclass from each Condition node's Type attribute. Save writes the same
' layout back through a temporary file. SaveScripts turns the two formulas into scripts under
' function names that Rename or Load derive from the definition name. The LongsFunctionInstance
' and ShortsFunctionInstance getters then build script instances from those names on first access,
' and DisposeVBA releases them.
Imports System.Text
Imports System.Xml
Imports DrasaDex
Imports OTVBA2016
Imports OTUtility2016

Public Class CDSSSignalRank
    Implements IDisposable

    Private msName As String
    Private mbReadOnly As Boolean
    Private mdLastModified As Date
    ''' <summary>
    ''' Set only by Rename and Load from the definition name. Both the saved script and the lazily
    ''' built instance use it.
    ''' </summary>
    Private msLongsFunctionName As String
    ''' <summary>
    ''' Built on first access to LongsFunctionInstance and cached until DisposeVBA sets it back to
    ''' Nothing.
    ''' </summary>
    Private moLongsFunctionInstance As CVBAIndicator
    Private msShortsFunctionName As String
    Private moShortsFunctionInstance As CVBAIndicator
    ''' <summary>
    ''' Keyed by each condition's Name, so the dictionary holds at most one condition per name.
    ''' </summary>
    Private mcolConditions As Dictionary(Of String, CDSSSignalRankCondition)
    ''' <summary>
    ''' Raw formula text as edited; SaveScript normalises it when it is written as a script.
    ''' </summary>
    Public LongsFormula As String
    Public ShortsFormula As String

    ''' <summary>
    ''' False after New, True after Reset, and read from the file's attribute by Load.
    ''' </summary>
    Public SortingOrderLongsAscending As Boolean
    Public SortingOrderShortsAscending As Boolean

    ''' <summary>
    ''' Leaves the name and both function names Nothing until Rename or Load sets them.
    ''' </summary>
    Public Sub New()
        mcolConditions = New Dictionary(Of String, CDSSSignalRankCondition)
    End Sub

    Public Sub New(sName As String)
        Me.New()
        Rename(sName)
    End Sub

    '******************************************************************************
    '* Dispose
    '******************************************************************************
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Releases only the two cached script instances; the conditions are not disposed.
        Const FUNCTION_NAME As String = "Dispose"
        Dim sNativeStackTrace As String = String.Empty

        ' Each Try here catches an exception only when FilterNativeException returns True for it;
        ' any other exception propagates to the caller.
        Try
            DisposeVBA()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    Public Sub DisposeVBA()
        Const FUNCTION_NAME As String = "DisposeVBA"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' Each instance is disposed and then cleared, so a second call does nothing and the
            ' next getter access builds a new instance.
            If moLongsFunctionInstance IsNot Nothing Then
                moLongsFunctionInstance.Dispose()
                moLongsFunctionInstance = Nothing
            End If
            If moShortsFunctionInstance IsNot Nothing Then
                moShortsFunctionInstance.Dispose()
                moShortsFunctionInstance = Nothing
            End If


        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    ''' <summary>
    ''' Set only by Load; Save skips writing when it is True.
    ''' </summary>
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Const FUNCTION_NAME As String = "IsReadOnly"
            Dim sNativeStackTrace As String = String.Empty

            Try
                Return mbReadOnly
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
                ' When the filter accepts an exception, the getter ends without a Return and
                ' yields the type's default value, here False.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Write time of the file at the last Load that got past the empty-XML check, or at the last
    ''' successful Save; otherwise the Date default.
    ''' </summary>
    Public ReadOnly Property LastModified() As Date
        Get
            Const FUNCTION_NAME As String = "LastModified"
            Dim sNativeStackTrace As String = String.Empty

            Try
                Return mdLastModified
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Const FUNCTION_NAME As String = "Name"
            Dim sNativeStackTrace As String = String.Empty

            Try
                Return msName
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' ToList builds a new list on each call, so adding or removing items in it leaves the
    ''' dictionary unchanged, although the items are the same condition objects.
    ''' </summary>
    Public ReadOnly Property Conditions() As List(Of CDSSSignalRankCondition)
        Get
            Const FUNCTION_NAME As String = "Conditions"
            Dim sNativeStackTrace As String = String.Empty

            Try
                Return mcolConditions.Values.ToList()
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
            End Try
        End Get
    End Property

    '******************************************************************************
    '* LongsFunctionInstance
    '******************************************************************************
    Public ReadOnly Property LongsFunctionInstance() As CVBAIndicator
        Get
            Const FUNCTION_NAME As String = "LongsFunctionInstance"
            Dim sNativeStackTrace As String = String.Empty

            Try
                ' Built only once, from msLongsFunctionName as it is at first access: AppPath,
                ' then "\VBA", then the script directory, then "\" and the function name.
                If moLongsFunctionInstance Is Nothing Then
                    Dim sVBAPath As String = AppPath() & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.enuDSSSignalRankFunc, "")
                    moLongsFunctionInstance = New CVBAIndicator(sVBAPath & "\" & msLongsFunctionName, False)
                End If
                Return moLongsFunctionInstance
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
            End Try
        End Get
    End Property

    '******************************************************************************
    '* ShortsFunctionInstance
    '******************************************************************************
    Public ReadOnly Property ShortsFunctionInstance() As CVBAIndicator
        Get
            Const FUNCTION_NAME As String = "ShortsFunctionInstance"
            Dim sNativeStackTrace As String = String.Empty

            Try
                ' Same lazy build as the longs getter, using the shorts function name.
                If moShortsFunctionInstance Is Nothing Then
                    Dim sVBAPath As String = AppPath() & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.enuDSSSignalRankFunc, "")
                    moShortsFunctionInstance = New CVBAIndicator(sVBAPath & "\" & msShortsFunctionName, False)
                End If
                Return moShortsFunctionInstance
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
            End Try
        End Get
    End Property

    '******************************************************************************
    '* Reset
    '******************************************************************************
    Public Sub Reset()
        Const FUNCTION_NAME As String = "Reset"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' Name, read-only flag, function names and cached instances are left as they are.
            mcolConditions.Clear()
            LongsFormula = String.Empty
            ShortsFormula = String.Empty
            ' Reset makes both directions ascending, whereas a new object starts with both False.
            SortingOrderLongsAscending = True
            SortingOrderShortsAscending = True
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    '******************************************************************************
    '* Rename
    '*
    '*
    '* Assumes: Any associated .vba script has already been renamed
    '*
    '******************************************************************************
    Public Sub Rename(sNewName As String)
        Const FUNCTION_NAME As String = "Rename"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' Only the names change here; instances already cached keep their old script until
            ' DisposeVBA clears them.
            msName = sNewName
            ' For the name "Alpha" this passes "_Alpha_Longs" to ScriptNameFix, and
            ' "_Alpha_Shorts" on the next line.
            msLongsFunctionName = CIDE.ScriptNameFix("_" & msName & "_Longs")
            msShortsFunctionName = CIDE.ScriptNameFix("_" & msName & "_Shorts")
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    '******************************************************************************
    '* AddCondition
    '******************************************************************************
    Public Sub AddCondition(oCondition As CDSSSignalRankCondition)
        Const FUNCTION_NAME As String = "AddCondition"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' A condition whose name is already present replaces the old entry instead of making
            ' Add throw.
            If mcolConditions.ContainsKey(oCondition.Name) Then
                mcolConditions.Remove(oCondition.Name)
            End If
            mcolConditions.Add(oCondition.Name, oCondition)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    '******************************************************************************
    '* Load
    '*
    '*
    '* Assumes: Any associated .vba script has already been loaded
    '*
    '******************************************************************************
    Public Sub Load(sFile As String)
        Const FUNCTION_NAME As String = "Load"
        Dim sNativeStackTrace As String = String.Empty
        Dim iType As Integer
        Dim oCondition As CDSSSignalRankCondition
        Dim oNodes As XmlNodeList
        Dim oDoc As XmlDocument
        Dim oNode As XmlNode, oConditionNode As XmlNode
        Dim oEx As Exception

        Try
            oDoc = New XmlDocument()
            ' With no resolver, external resources referenced by the document are not fetched
            ' while it loads.
            oDoc.XmlResolver = Nothing
            msName = System.IO.Path.GetFileNameWithoutExtension(sFile)
            ' Drops the last three characters of the base name: "Alpha123.xml" gives "Alpha123"
            ' and then "Alpha". A base name shorter than three characters makes Substring throw
            ' before the inner Try.
            msName = msName.Substring(0, msName.Length - 3)
            msLongsFunctionName = CIDE.ScriptNameFix("_" & msName & "_Longs")
            msShortsFunctionName = CIDE.ScriptNameFix("_" & msName & "_Shorts")
            Try
                ' Any failure from here on (file not found, malformed XML, duplicate condition
                ' names) is logged by the inner Catch, and Load returns with whatever fields were
                ' set before the failure.
                oDoc.Load(sFile)
                'Return if xml empty
                If oDoc.InnerXml.Length = 0 Then Return

                'Track file changes
                mdLastModified = System.IO.File.GetLastWriteTime(sFile)

                'Read values
                oNode = oDoc.SelectSingleNode("/SignalRank")
                ' Case-insensitive match against "True": "true" and "TRUE" give True, and any
                ' other value gives False.
                mbReadOnly = (String.Compare(GetXMLValue(oNode, "@ReadOnly"), Boolean.TrueString, True) = 0)
                LongsFormula = GetXMLValue(oNode, "@LongsFormula")
                ShortsFormula = GetXMLValue(oNode, "@ShortsFormula")

                SortingOrderLongsAscending = (String.Compare(GetXMLValue(oNode, "@SortLongsAscending"), Boolean.TrueString, True) = 0)
                SortingOrderShortsAscending = (String.Compare(GetXMLValue(oNode, "@SortShortsAscending"), Boolean.TrueString, True) = 0)

                ' Only Condition elements directly under /SignalRank/Conditions are read.
                oNodes = oDoc.SelectNodes("/SignalRank/Conditions/Condition")
                ' A new dictionary replaces the old one, so conditions added before Load are
                ' dropped.
                mcolConditions = New Dictionary(Of String, CDSSSignalRankCondition)(oNodes.Count)
                For Each oConditionNode In oNodes
                    ' Type selects the subclass. Any value other than the APR or PPT enum value,
                    ' including one that does not parse, builds a HitRate condition.
                    iType = StringToIntegerUS(GetXMLValue(oConditionNode, "@Type"))
                    If iType = enumDSSSignalRankConditionType.enumDSSSRCTypeAPR Then
                        oCondition = New CDSSSignalRankConditionAPR(oConditionNode)
                    ElseIf iType = enumDSSSignalRankConditionType.enumDSSSRCTypePPT Then
                        oCondition = New CDSSSignalRankConditionPPT(oConditionNode)
                    Else
                        oCondition = New CDSSSignalRankConditionHitRate(oConditionNode)
                    End If
                    ' A second node with the same Name makes Add throw; the inner Catch logs it
                    ' and the remaining nodes are not loaded.
                    mcolConditions.Add(oCondition.Name, oCondition)
                Next
            Catch ex As Exception
                oEx = ex
                LogError(oEx, Err.Number, Err.Description, True)
            End Try
            ' Reached both after a full read and after the inner Catch has logged a failure.
            Return
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    '******************************************************************************
    '* Save
    '******************************************************************************
    Public Sub Save(sFile As String)
        Const FUNCTION_NAME As String = "Save"
        Dim sNativeStackTrace As String = String.Empty
        ' The temporary name appends "tmp" to the whole path, so "Alpha.xml" gets "Alpha.xmltmp".
        Dim sTempFile As String = sFile & "tmp"
        Dim oTextWriter As XmlTextWriter
        Dim oCondition As CDSSSignalRankCondition
        Dim oEx As Exception

        Try
            ' Nothing is written for a read-only definition, and LastModified stays as it was.
            If mbReadOnly Then Return
            ' Clears a temp file left by an earlier failed save so the writer starts from an empty
            ' file.
            If System.IO.File.Exists(sTempFile) Then System.IO.File.Delete(sTempFile)

            oTextWriter = New XmlTextWriter(sTempFile, Encoding.UTF8)
            Try
                With oTextWriter
                    .WriteStartDocument()
                    XMLNewLine(oTextWriter, 0)
                    .WriteStartElement("SignalRank")
                    ' No ReadOnly attribute is written, so a file saved here loads back with
                    ' IsReadOnly False.
                    .WriteAttributeString("LongsFormula", LongsFormula)
                    .WriteAttributeString("ShortsFormula", ShortsFormula)
                    ' Writes "True" or "False", which Load matches case-insensitively against
                    ' Boolean.TrueString.
                    .WriteAttributeString("SortLongsAscending", TIIf(SortingOrderLongsAscending, Boolean.TrueString, Boolean.FalseString))
                    .WriteAttributeString("SortShortsAscending", TIIf(SortingOrderShortsAscending, Boolean.TrueString, Boolean.FalseString))

                    XMLNewLine(oTextWriter, 1)
                    .WriteStartElement("Conditions")
                    For Each oCondition In mcolConditions.Values
                        XMLNewLine(oTextWriter, 2)
                        .WriteStartElement("Condition")

                        ' These codes must stay in step with the enum values Load tests, since any
                        ' code Load does not match as APR or PPT comes back as a HitRate
                        ' condition.
                        If TypeOf oCondition Is CDSSSignalRankConditionAPR Then
                            .WriteAttributeString("Type", "1")
                        ElseIf TypeOf oCondition Is CDSSSignalRankConditionPPT Then
                            .WriteAttributeString("Type", "2")
                        Else
                            .WriteAttributeString("Type", "3")
                        End If

                        ' The condition adds its attributes to the Condition element that is still
                        ' open, after Type. XmlTextWriter accepts attributes only before any
                        ' element content is written.
                        oCondition.Save(oTextWriter)

                        .WriteEndElement()
                    Next
                    XMLNewLine(oTextWriter, 1)
                    .WriteEndElement()

                    XMLNewLine(oTextWriter, 0)
                    .WriteEndElement()
                    .WriteEndDocument()
                End With

                ' The existing file is removed only after the whole document has been written to
                ' the temp file, so a failure while writing leaves it in place.
                If System.IO.File.Exists(sFile) Then System.IO.File.Delete(sFile)
                ' The writer must be closed before the rename because it holds the temp file open.
                ' Setting it to Nothing stops the Finally block from closing it a second time.
                oTextWriter.Close()
                oTextWriter = Nothing
                FileSystem.Rename(sTempFile, sFile)

                ' Recorded after the rename so it reflects the final file.
                mdLastModified = System.IO.File.GetLastWriteTime(sFile)
            Catch ex As Exception
                oEx = ex
                LogError(oEx, Err.Number, Err.Description, True)
            Finally
                ' Runs only on failure paths, where it releases the temp file; that file remains
                ' on disk until the next Save deletes it.
                If oTextWriter IsNot Nothing Then oTextWriter.Close()
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    '******************************************************************************
    '* SaveScripts
    '******************************************************************************
    Public Sub SaveScripts()
        ' Uses the current formulas and function names, so it should run after Rename for the
        ' scripts to be saved under the new names.
        Const FUNCTION_NAME As String = "SaveScripts"
        Dim sNativeStackTrace As String = String.Empty

        Try
            '** Save Longs Function
            SaveScript(msLongsFunctionName, LongsFormula)

            '** Save Shorts Function
            SaveScript(msShortsFunctionName, ShortsFormula)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    '******************************************************************************
    '* SaveScript
    '******************************************************************************
    Private Sub SaveScript(sFunctionName As String, sScript As String)
        ' Flattens the formula to one line and makes it return a value: "Close > Open" becomes
        ' "Return Close > Open", and "return x" is kept unchanged.
        sScript = sScript.Replace(vbNewLine, " ").Trim()
        ' InStr with a text comparison returns 1 only when the script begins with "Return" in any
        ' letter case.
        If InStr(sScript, "Return", CompareMethod.Text) <> 1 Then
            sScript = "Return " & sScript
        End If

        ' The directive is placed on its own line ahead of the one-line expression.
        sScript = CIDE.GetScriptDirective(enumVBAScriptType.enuDSSSignalRankFunc) & vbNewLine & sScript

        CIDE.SaveScript(enumVBAScriptType.enuDSSSignalRankFunc, "", sFunctionName, sScript, True)
    End Sub
End Class

''' <summary>
''' A condition read from and written to the attributes of one Condition element.
''' CDSSSignalRank.Load chooses which subclass to build from the Type attribute and passes the node
''' to it.
''' </summary>
Public Class CDSSSignalRankCondition
    Implements IDisposable

    Private msName As String
    Public SigsBack As Integer
    Public Comparison As Integer
    Public CompareValue As Single

    ''' <summary>
    ''' Each instance is filled from its XML node as it is constructed.
    ''' </summary>
    Public Sub New(xmlNode As XmlNode)
        Load(xmlNode)
    End Sub

    '******************************************************************************
    '* Dispose
    '******************************************************************************
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Holds no resources, so there is nothing to release.
        Const FUNCTION_NAME As String = "Dispose"
        Dim sNativeStackTrace As String = String.Empty

        Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Const FUNCTION_NAME As String = "Name"
            Dim sNativeStackTrace As String = String.Empty

            Try
                Return msName
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
            End Try
        End Get
    End Property

    '******************************************************************************
    '* Load
    '******************************************************************************
    Public Sub Load(xmlNode As XmlNode)
        Const FUNCTION_NAME As String = "Load"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' This name becomes the condition's key in CDSSSignalRank, and Save writes it back
            ' unchanged.
            msName = GetXMLValue(xmlNode, "@Name")
            ' The numbers are parsed with the ...US helpers, and Save writes them with
            ' NumericToUS, so the text format has to stay the same in both directions.
            SigsBack = StringToIntegerUS(GetXMLValue(xmlNode, "@SigsBack"))
            Comparison = StringToIntegerUS(GetXMLValue(xmlNode, "@Comparison"))
            CompareValue = StringToNumericUS(GetXMLValue(xmlNode, "@CompareValue"))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub

    '******************************************************************************
    '* Save
    '******************************************************************************
    Public Sub Save(xmlWriter As XmlTextWriter)
        Const FUNCTION_NAME As String = "Save"
        Dim sNativeStackTrace As String = String.Empty

        Try
            With xmlWriter
                ' Writes attributes only: the caller has opened the Condition element and written
                ' Type, and it closes the element after this returns.
                .WriteAttributeString("Name", msName)
                .WriteAttributeString("SigsBack", NumericToUS(SigsBack))
                .WriteAttributeString("Comparison", NumericToUS(Comparison))
                .WriteAttributeString("CompareValue", NumericToUS(CompareValue))
            End With
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace, False)
        End Try
    End Sub
End Class
