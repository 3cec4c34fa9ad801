Imports System.IO
Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports DrasaDex
Imports OTLanguage2016

' An indicator whose values come from a formula of the language (a script under VBA\ or text typed
' in the formula builder). The formula is compiled as Visual Basic against OTLanguage2016, so it
' calls the language's functions by name, and runs on the series handed to GetEntryFilterData.
Public Class CVBAIndicator
    Inherits CIndicatorBase

    Private ReadOnly msFormula As String
    Private moMethod As MethodInfo
    Private msError As String = ""

    Public Sub New(ByVal sScriptPath As String, ByVal bIsFormula As Boolean)
        If bIsFormula Then
            msFormula = sScriptPath
        Else
            Dim sFile As String = If(File.Exists(sScriptPath), sScriptPath, sScriptPath & ".txt")
            msFormula = If(File.Exists(sFile), CIDE.ScriptText(sFile), "")
            Name = Path.GetFileNameWithoutExtension(sScriptPath)
        End If
        AddLine("Formula", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
        moMethod = Compile(msFormula, msError)
    End Sub

    Public ReadOnly Property Formula As String
        Get
            Return msFormula
        End Get
    End Property

    ' The compiler's messages, empty when the formula compiled.
    Public ReadOnly Property CompileError As String
        Get
            Return msError
        End Get
    End Property

    ' A formula is an expression, or a script body with Return, compiled as the Evaluate of a CVBAScriptBase: a
    ' series of the language's functions, or one value a bar (Close, Plot ...). Directive lines (#...) are not
    ' compiled; each message gives its line in the script ("Line 3: ...").
    Public Shared Function Compile(ByVal sFormula As String, ByRef sError As String) As MethodInfo
        sError = ""
        If String.IsNullOrWhiteSpace(sFormula) Then sError = "The formula is empty." : Return Nothing
        Dim asLines() As String = sFormula.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        For i As Integer = 0 To asLines.Length - 1
            If asLines(i).TrimStart().StartsWith("#") Then asLines(i) = "'" & asLines(i)
        Next
        If sFormula.IndexOf("Return ", StringComparison.OrdinalIgnoreCase) < 0 Then
            Dim nFirst As Integer = Array.FindIndex(asLines, Function(l) l.Trim() <> "" AndAlso Not l.TrimStart().StartsWith("'"))
            If nFirst >= 0 Then asLines(nFirst) = "Return " & asLines(nFirst)
        End If
        Dim sHeader As String = "Option Strict Off" & vbLf & "Imports System" & vbLf & "Imports Microsoft.VisualBasic" & vbLf & "Imports DrasaDex" & vbLf & "Imports OTLanguage2016" & vbLf & "Imports OTLanguage2016._modIndicators" & vbLf & "Imports OTLanguage2016._modMain" & vbLf &
            "Public Class CFormula" & vbLf & "Inherits OTVBA2016.CVBAScriptBase" & vbLf & "Public Overrides Function Evaluate() As Object" & vbLf
        Dim nHeaderLines As Integer = sHeader.Split(CChar(vbLf)).Length - 1
        Dim sSource As String = sHeader & String.Join(vbLf, asLines) & vbLf & "End Function" & vbLf & "End Class"
        Dim aoRefs As New List(Of MetadataReference)
        For Each oAssembly As Assembly In {GetType(Object).Assembly, GetType(Uri).Assembly, GetType(Enumerable).Assembly, GetType(Microsoft.VisualBasic.Constants).Assembly, GetType(CIndicatorBase).Assembly, GetType(CLanguageLib).Assembly, GetType(OTIndi2016.CIndicatorLib).Assembly, GetType(CVBAScriptBase).Assembly}
            aoRefs.Add(MetadataReference.CreateFromFile(oAssembly.Location))
        Next
        Dim oCompilation = VisualBasicCompilation.Create("Formula" & Guid.NewGuid().ToString("N"), {VisualBasicSyntaxTree.ParseText(sSource)}, aoRefs,
            New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary, optionStrict:=OptionStrict.Off, concurrentBuild:=False))
        Using oStream As New MemoryStream
            Dim oResult = oCompilation.Emit(oStream)
            If Not oResult.Success Then
                sError = String.Join(vbNewLine, oResult.Diagnostics.Where(Function(d) d.Severity = DiagnosticSeverity.Error).Select(Function(d) "Line " & Math.Max(1, d.Location.GetLineSpan().StartLinePosition.Line + 1 - nHeaderLines) & ": " & d.GetMessage()))
                Return Nothing
            End If
            Return Assembly.Load(oStream.ToArray()).GetType("CFormula").GetMethod("Evaluate")
        End Using
    End Function

    ' Runs a compiled formula on a series, once a bar (a formula giving the whole series runs once); oScript keeps
    ' what it plotted. False (and the reason) when a function failed or threw.
    Public Shared Function Evaluate(ByVal oMethod As MethodInfo, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afOut() As Single, ByRef sError As String, Optional ByRef oScript As CVBAScriptBase = Nothing) As Boolean
        sError = ""
        If oMethod Is Nothing OrElse oDP Is Nothing OrElse oDP.NumRec = 0 Then sError = "Nothing to evaluate." : Return False
        SyncLock GetType(_modMain)
            _modMain.SymbolData = oDP
            _modIndicators._Initialize(If(oIndicators, New OTIndi2016.CIndicatorLib))
            _modMain._SetVBAFailure(False)
            oScript = CType(Activator.CreateInstance(oMethod.DeclaringType), CVBAScriptBase)
            afOut = New Single(oDP.NumRec - 1) {}
            Try
                For nBar As Integer = 0 To oDP.NumRec - 1
                    oScript.Bar = nBar
                    Dim oValue As Object = oMethod.Invoke(oScript, Nothing)
                    If oValue Is Nothing OrElse TypeOf oValue Is Single() Then afOut = CType(oValue, Single()) : Exit For
                    afOut(nBar) = CSng(oValue)
                Next
            Catch ex As TargetInvocationException
                sError = ex.InnerException.Message : Return False
            End Try
            If _modMain.gbVBAFailure OrElse afOut Is Nothing Then sError = "A function of the formula could not be computed." : Return False
        End SyncLock
        Return True
    End Function

    Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Dim afOut() As Single = Nothing
        If Not Evaluate(moMethod, oDP, oIndicators, afOut, msError) Then Return False
        afLongIndicator = afOut : afShortIndicator = afOut : bSeperateArrays = False
        Return True
    End Function

    ' What the script handed to Plot / PlotPrice, each in its place; else its values in a pane of their own.
    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
        Dim afOut() As Single = Nothing, oScript As CVBAScriptBase = Nothing
        If Not Evaluate(moMethod, oDP, oIndicators, afOut, msError, oScript) Then Exit Sub
        If oScript.Plots.Count = 0 Then oScript.Plots.Add("", afOut)
        For Each sName As String In oScript.Plots.Keys
            afOut = oScript.Plots(sName)
            If oScript.PricePlots.Contains(sName) Then oPlot.PlotPriceIndicator(0, afOut.Length - 1, afOut, manLineColor(0), manLineStyle(0), manLineWidth(0)) : Continue For
            Dim afMin() As Single = Enumerable.Repeat(afOut.Min(), afOut.Length).ToArray(), afMax() As Single = Enumerable.Repeat(afOut.Max(), afOut.Length).ToArray()
            oPlot.PlotFullIndicator(0, afOut.Length - 1, afOut, manLineColor(0), manLineStyle(0), manLineWidth(0), afMin, afMax)
        Next
    End Sub
End Class
