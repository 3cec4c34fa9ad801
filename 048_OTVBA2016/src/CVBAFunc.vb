Imports System.IO
Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports DrasaDex
Imports OTLanguage2016

' A formula of the language saved as a script (its path, or the path with ".txt"), giving one value a bar:
' CVBAFuncFloat a number (an expression of the language's series, as CVBAIndicator), CVBAFuncBool a condition
' written for one bar, Bar, over the series Open, High, Low, Close and Volume and the language's functions
' (e.g. "Close(Bar) > MovingAverage(20)(Bar)").
Public Class CVBAFuncFloat

    ''' <summary>
    ''' Nothing when compiling failed, in which case CompileError holds the messages.
    ''' </summary>
    Private ReadOnly moMethod As MethodInfo
    Public ReadOnly CompileError As String = ""

    Public Sub New(ByVal sScriptPath As String)
        ' The script is compiled by CVBAIndicator.Compile, not by CVBAFuncBool.Compile, so it is
        ' an expression or a body with Return giving a value per bar or a Single() series. A
        ' missing file reads as "", which Compile reports as "The formula is empty."
        moMethod = CVBAIndicator.Compile(CVBAFuncBool.ReadScript(sScriptPath), CompileError)
    End Sub

    Public Function GetFloatData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afData() As Single) As Boolean
        Dim sError As String = ""
        ' The error text is dropped; the caller only learns success, and afData receives the
        ' series built by CVBAIndicator.Evaluate.
        Return CVBAIndicator.Evaluate(moMethod, oDP, oIndicators, afData, sError)
    End Function

End Class

Public Class CVBAFuncBool

    Private ReadOnly moMethod As MethodInfo
    Public ReadOnly CompileError As String = ""

    Public Sub New(ByVal sScriptPath As String)
        moMethod = Compile(ReadScript(sScriptPath), CompileError)
    End Sub

    Friend Shared Function ReadScript(ByVal sScriptPath As String) As String
        ' The path is tried as given, then with ".txt" appended; if neither exists the result is
        ' "".
        Dim sFile As String = If(File.Exists(sScriptPath), sScriptPath, sScriptPath & ".txt")
        Return If(File.Exists(sFile), File.ReadAllText(sFile), "")
    End Function

    Public Shared Function Compile(ByVal sFormula As String, ByRef sError As String) As MethodInfo
        sError = ""
        If String.IsNullOrWhiteSpace(sFormula) Then sError = "The formula is empty." : Return Nothing
        ' The trimmed formula is pasted into `abResult(Bar) = CBool(...)` inside a loop over Bar.
        ' Open to Volume are local arrays, so the formula indexes them, e.g. "Close(Bar) >
        ' Close(Bar - 1)". Bars outside nFirst..nLast stay False, and compiler messages refer to
        ' lines of this generated source.
        Dim sSource As String = "Option Strict Off" & vbLf & "Imports System" & vbLf & "Imports Microsoft.VisualBasic" & vbLf & "Imports DrasaDex" & vbLf & "Imports OTLanguage2016" & vbLf & "Imports OTLanguage2016._modIndicators" & vbLf & "Imports OTLanguage2016._modMain" & vbLf &
            "Public Module modCondition" & vbLf & "Public Function Evaluate(ByVal nFirst As Integer, ByVal nLast As Integer) As Boolean()" & vbLf &
            "Dim Open() As Single = SymbolData.ArrOpen, High() As Single = SymbolData.ArrHigh, Low() As Single = SymbolData.ArrLow, Close() As Single = SymbolData.ArrClose, Volume() As Single = SymbolData.ArrVolume" & vbLf &
            "Dim abResult(SymbolData.NumRec - 1) As Boolean" & vbLf & "For Bar As Integer = nFirst To nLast" & vbLf & "abResult(Bar) = CBool(" & sFormula.Trim() & ")" & vbLf & "Next" & vbLf & "Return abResult" & vbLf & "End Function" & vbLf & "End Module"
        Dim aoRefs As New List(Of MetadataReference)
        ' Location must be a file on disk for each of these assemblies, since references are
        ' created from files.
        For Each oAssembly As Assembly In {GetType(Object).Assembly, GetType(Uri).Assembly, GetType(Enumerable).Assembly, GetType(Microsoft.VisualBasic.Constants).Assembly, GetType(CIndicatorBase).Assembly, GetType(CLanguageLib).Assembly, GetType(OTIndi2016.CIndicatorLib).Assembly}
            aoRefs.Add(MetadataReference.CreateFromFile(oAssembly.Location))
        Next
        ' A GUID in the assembly name gives every compile a distinct name, so repeated compiles
        ' can all be loaded side by side.
        Dim oCompilation = VisualBasicCompilation.Create("Condition" & Guid.NewGuid().ToString("N"), {VisualBasicSyntaxTree.ParseText(sSource)}, aoRefs,
            New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary, optionStrict:=OptionStrict.Off, concurrentBuild:=False))
        Using oStream As New MemoryStream
            Dim oResult = oCompilation.Emit(oStream)
            If Not oResult.Success Then
                ' Only Error diagnostics are joined, one per line; warnings do not fail the
                ' compile.
                sError = String.Join(vbNewLine, oResult.Diagnostics.Where(Function(d) d.Severity = DiagnosticSeverity.Error).Select(Function(d) d.GetMessage()))
                Return Nothing
            End If
            ' The emitted bytes are loaded as a new assembly. Evaluate is a module function and
            ' therefore Shared, which is why it is invoked with a Nothing target below.
            Return Assembly.Load(oStream.ToArray()).GetType("modCondition").GetMethod("Evaluate")
        End Using
    End Function

    ' abResult(i) tells whether the condition holds at bar i, for the bars nFirst to nLast.
    Public Function GetBooleanData(ByVal oDP As CNSDPBase, ByVal nFirst As Integer, ByVal nLast As Integer, ByVal oIndicators As CIndicatorLibBase, ByVal oParam1 As Object, ByVal oParam2 As Object, ByRef abResult() As Boolean) As Boolean
        ' abResult is left untouched when there is no compiled method or no data.
        If moMethod Is Nothing OrElse oDP Is Nothing OrElse oDP.NumRec = 0 Then Return False
        ' SymbolData and the indicator library are shared globals read by the compiled code.
        ' CVBAIndicator.Evaluate locks the same type object, so the two kinds of runs never
        ' interleave.
        SyncLock GetType(_modMain)
            _modMain.SymbolData = oDP
            ' Without a library from the caller, a new OTIndi2016.CIndicatorLib is used.
            _modIndicators._Initialize(If(oIndicators, New OTIndi2016.CIndicatorLib))
            ' The failure flag is cleared first so the result returned below reflects only this
            ' run.
            _modMain._SetVBAFailure(False)
            Try
                ' The bounds are clamped to the data; e.g. nFirst -5 and nLast 999 with NumRec 500
                ' run bars 0 to 499. The array always has NumRec entries.
                abResult = CType(moMethod.Invoke(Nothing, New Object() {Math.Max(0, nFirst), Math.Min(nLast, oDP.NumRec - 1)}), Boolean())
            Catch ex As TargetInvocationException
                ' An exception thrown inside the formula arrives wrapped in
                ' TargetInvocationException; abResult keeps its previous value.
                Return False
            End Try
            ' True unless a language function set the failure flag while the formula ran.
            Return Not _modMain.gbVBAFailure
        End SyncLock
    End Function

End Class
