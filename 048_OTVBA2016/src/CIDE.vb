Imports System.IO
Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports DrasaDex
Imports OTUtility2016.modAppUtils

' The script side of the VBA environment: where each kind of script lives (AppPath\VBA\<folder>), its directive
' line, valid script names, and compiling script files into one assembly with the VB compiler (errors by file and line).
Public Class CIDE
    Implements ICIDE

    Private mfrmIDE As frmIDE

    ' One compiler message of a script: file name, line in that file (1-based) and text.
    Public Structure VBAErrorMsg
        Dim sFileName As String
        Dim nLine As Integer
        Dim sError As String
        Public Overrides Function ToString() As String
            Return "FileName: " & sFileName & "; Line: " & nLine & "; " & sError
        End Function
    End Structure

    ' "\OmniPilot" for enuOmniPilot, "\Indicator" for enuIndicator ...; sName (a sub folder) is appended when given.
    Public Shared Function GetScriptDirectory(ByVal nType As enumVBAScriptType, ByVal sName As String) As String
        Dim sDir As String = "\" & KindName(nType)
        If Not String.IsNullOrEmpty(sName) Then sDir &= "\" & sName
        Return sDir
    End Function

    Public Shared Function GetScriptFiles(ByVal nType As enumVBAScriptType) As String()
        Dim sDir As String = AppPath() & "\VBA" & GetScriptDirectory(nType, "")
        If Not Directory.Exists(sDir) Then Return New String() {}
        Dim asFiles() As String = Directory.GetFiles(sDir, "*.txt")
        Array.Sort(asFiles, StringComparer.OrdinalIgnoreCase)
        Return asFiles
    End Function

    ' The first line of a new script of that kind; directive lines (#...) are not compiled.
    Public Shared Function GetScriptDirective(ByVal nType As enumVBAScriptType) As String
        Return "#" & KindName(nType)
    End Function

    ' The kind's name without "enu"; StartEnum and EndEnum share their values with Indicator and QuickIndicator.
    Private Shared Function KindName(ByVal nType As enumVBAScriptType) As String
        Return [Enum].GetNames(GetType(enumVBAScriptType)).First(Function(s) s <> "enuStartEnum" AndAlso s <> "enuEndEnum" AndAlso CInt([Enum].Parse(GetType(enumVBAScriptType), s)) = nType).Substring(3)
    End Function

    ' A valid VB name from a script name: other characters become "_"; with bPrefix a name starting with a digit gets "_".
    Public Shared Function ScriptNameFix(ByVal sName As String, Optional ByVal bPrefix As Boolean = True) As String
        Dim sb As New System.Text.StringBuilder
        For Each c As Char In sName
            sb.Append(If(Char.IsLetterOrDigit(c) OrElse c = "_"c, c, "_"c))
        Next
        If bPrefix AndAlso sb.Length > 0 AndAlso Char.IsDigit(sb(0)) Then sb.Insert(0, "_")
        Return sb.ToString()
    End Function

    ' Compiles each script file as a Module named by ScriptNameFix(file name) into one assembly. asReferences are
    ' assembly file names (found among the loaded assemblies, the framework folder, AppPath\DLLs or AppPath).
    Public Shared Function CompileScripts(ByVal asFiles() As String, ByVal asReferences() As String, ByVal asImports() As String, ByRef aErrors() As VBAErrorMsg) As Assembly
        Dim colTrees As New List(Of SyntaxTree)
        Dim sHeader As String = "Option Strict Off" & vbLf & String.Join(vbLf, asImports.Select(Function(s) "Imports " & s.Trim())) & vbLf
        Dim nHeaderLines As Integer = asImports.Length + 2
        For Each sFile As String In asFiles
            Dim asLines() As String = File.ReadAllLines(sFile)
            For i As Integer = 0 To asLines.Length - 1
                If asLines(i).TrimStart().StartsWith("#") Then asLines(i) = "'" & asLines(i)
            Next
            Dim sModule As String = ScriptNameFix(Path.GetFileNameWithoutExtension(sFile))
            colTrees.Add(VisualBasicSyntaxTree.ParseText(sHeader & "Public Module " & sModule & vbLf & String.Join(vbLf, asLines) & vbLf & "End Module", path:=Path.GetFileName(sFile)))
        Next
        Dim oCompilation = VisualBasicCompilation.Create("Script" & Guid.NewGuid().ToString("N"), colTrees, ResolveReferences(asReferences),
            New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary, optionStrict:=OptionStrict.Off, concurrentBuild:=False))
        Using oStream As New MemoryStream
            Dim oResult = oCompilation.Emit(oStream)
            aErrors = oResult.Diagnostics.Where(Function(d) d.Severity = DiagnosticSeverity.Error).Select(Function(d) New VBAErrorMsg With {
                .sFileName = d.Location.GetLineSpan().Path, .nLine = d.Location.GetLineSpan().StartLinePosition.Line + 1 - nHeaderLines, .sError = d.Id & ": " & d.GetMessage()}).ToArray()
            If Not oResult.Success Then Return Nothing
            Return Assembly.Load(oStream.ToArray())
        End Using
    End Function

    Private Shared Function ResolveReferences(ByVal asReferences() As String) As List(Of MetadataReference)
        Dim colRefs As New List(Of MetadataReference) From {MetadataReference.CreateFromFile(GetType(Object).Assembly.Location)}
        For Each sRef As String In asReferences
            Dim sName As String = Path.GetFileNameWithoutExtension(sRef.Trim())
            Dim oLoaded As Assembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) Not a.IsDynamic AndAlso String.Compare(a.GetName().Name, sName, True) = 0 AndAlso a.Location <> "")
            Dim sPath As String = If(oLoaded IsNot Nothing, oLoaded.Location, Nothing)
            If sPath Is Nothing Then
                sPath = {Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory(), AppPath() & "\DLLs", AppPath()}.Select(Function(d) Path.Combine(d, sName & ".dll")).FirstOrDefault(Function(f) File.Exists(f))
            End If
            If sPath IsNot Nothing AndAlso sPath <> GetType(Object).Assembly.Location Then colRefs.Add(MetadataReference.CreateFromFile(sPath))
        Next
        Return colRefs
    End Function

    ' The one IDE object (modGlobals.goIDE), made on first use.
    Public Shared Function GetInstance() As CIDE
        If goIDE Is Nothing Then goIDE = New CIDE
        Return goIDE
    End Function

    ' The kind of the function scripts a compile project is made of.
    Private Shared Function ProjectScriptType(ByVal nProject As enuVBACompileProject) As enumVBAScriptType
        Select Case nProject
            Case enuVBACompileProject.enuCompileDSSSignalRanks : Return enumVBAScriptType.enuDSSSignalRankFunc
            Case enuVBACompileProject.enuCompileDSSMarketFilters : Return enumVBAScriptType.enuDSSMarketFilterFunc
            Case enuVBACompileProject.enuCompileQuickIndicators : Return enumVBAScriptType.enuQuickIndicator
            Case enuVBACompileProject.enuCompileDynamicTrends : Return enumVBAScriptType.enuDynamicTrendFunc
            Case enuVBACompileProject.enuCompileStrategies : Return enumVBAScriptType.enuBoolFunc
        End Select
        Return enumVBAScriptType.enuInvalid
    End Function

    ' A script file's text without its directive lines.
    Public Shared Function ScriptText(ByVal sFile As String) As String
        Return String.Join(vbNewLine, File.ReadAllLines(sFile).Where(Function(s) Not s.TrimStart().StartsWith("#")))
    End Function

    ' Writes AppPath\VBA\<kind>[\sName]\sScriptName.txt; an existing file stays unless bOverwrite. Returns the script the file holds.
    Public Shared Function SaveScript(ByVal nType As enumVBAScriptType, ByVal sName As String, ByVal sScriptName As String, ByVal sScript As String, ByVal bOverwrite As Boolean) As String
        Dim sDir As String = AppPath() & "\VBA" & GetScriptDirectory(nType, sName)
        Dim sFile As String = sDir & "\" & sScriptName & ".txt"
        If Not bOverwrite AndAlso File.Exists(sFile) Then Return ScriptText(sFile)
        Directory.CreateDirectory(sDir)
        File.WriteAllText(sFile, sScript)
        Return sScript
    End Function

    ' Deletes the script files of a compile project (sProject: its sub folder).
    Public Shared Sub DeleteProjectScripts(ByVal nProject As enuVBACompileProject, ByVal sProject As String)
        Dim sDir As String = AppPath() & "\VBA" & GetScriptDirectory(ProjectScriptType(nProject), sProject)
        If Not Directory.Exists(sDir) Then Exit Sub
        For Each sFile As String In Directory.GetFiles(sDir, "*.txt")
            File.Delete(sFile)
        Next
    End Sub

    ' Compiles each function script of the project; False with the errors by script in sErrorLog.
    Public Function Compile(ByVal nCompileType As enuVBACompileProject, ByVal sProject As String, ByVal bDebug As Boolean, ByVal bStrict As Boolean,
            ByVal bAllowPartialCompile As Boolean, ByVal bForce As Boolean, ByVal dKnownModified As Date, ByRef sErrorLog As String) As Boolean Implements ICIDE.Compile
        Dim nType As enumVBAScriptType = ProjectScriptType(nCompileType)
        If nType = enumVBAScriptType.enuInvalid Then sErrorLog = "No scripts make up the project " & nCompileType.ToString() : Return False
        Dim sDir As String = AppPath() & "\VBA" & GetScriptDirectory(nType, sProject)
        Dim sb As New System.Text.StringBuilder
        For Each sFile As String In If(Directory.Exists(sDir), Directory.GetFiles(sDir, "*.txt"), New String() {})
            Dim sError As String = ""
            CVBAIndicator.Compile(File.ReadAllText(sFile), sError)
            For Each sLine As String In sError.Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
                sb.AppendLine(Path.GetFileNameWithoutExtension(sFile) & ": " & sLine)
            Next
        Next
        sErrorLog = sb.ToString()
        Return sErrorLog = ""
    End Function

    ' The script window (Edit > OmniLanguage): without the PRO edition the scripts are only shown, not saved or compiled.
    Public Sub ShowIDE(ByVal bAuthorizedPro As Boolean) Implements ICIDE.ShowIDE
        If mfrmIDE Is Nothing OrElse mfrmIDE.IsDisposed Then mfrmIDE = New frmIDE
        mfrmIDE.Initialize(bAuthorizedPro)
        mfrmIDE.Show()
        mfrmIDE.Activate()
    End Sub

    Public Sub HideIDE() Implements ICIDE.HideIDE
        If mfrmIDE IsNot Nothing AndAlso Not mfrmIDE.IsDisposed Then mfrmIDE.Hide()
    End Sub

    ' Function scripts are compiled by their instances (CVBAIndicator) when first used, so there are no delegates to rebind.
    Public Sub UpdateDelegates(ByVal nCompileType As enuVBACompileProject)
    End Sub

    ' A name usable as a VB identifier (script function, module): no keyword.
    Public Shared Function IsValidNETName(ByVal sName As String) As Boolean
        Return SyntaxFacts.IsValidIdentifier(sName) AndAlso SyntaxFacts.GetKeywordKind(sName) = SyntaxKind.None
    End Function

    ' The messages of a failed Compile's log, one per line "<script>: <error>" (041 frmAddQuickIndicator).
    Public Shared Function GetFailedFileVBAErrorMsg(ByVal sErrorLog As String) As VBAErrorMsg()
        Return sErrorLog.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) New VBAErrorMsg With {
            .sFileName = s.Substring(0, Math.Max(0, s.IndexOf(": "))), .sError = s.Substring(s.IndexOf(": ") + 1).Trim()}).ToArray()
    End Function

    ' The messages as the user reads them: one a line, with the script's file name and line number when asked.
    Public Shared Function ConvertErrorMsgIntoString(ByVal aErrors() As VBAErrorMsg, ByVal bLine As Boolean, ByVal bFileName As Boolean, ByVal sSource As String) As String
        Return String.Join(vbNewLine, aErrors.Select(Function(e) If(bFileName, If(e.sFileName = "", sSource, e.sFileName) & ".txt: ", "") & If(bLine AndAlso e.nLine > 0, "Line " & e.nLine & ": ", "") & e.sError))
    End Function

    ' Deletes one script (AppPath\VBA\<kind>[\sProject]\sName.txt); function scripts have no delegates to rebind (bUpdate).
    Public Sub DeleteScript(ByVal sName As String, ByVal nType As enumVBAScriptType, ByVal sProject As String, ByVal bUpdate As Boolean)
        Dim sFile As String = AppPath() & "\VBA" & GetScriptDirectory(nType, sProject) & "\" & sName & ".txt"
        If File.Exists(sFile) Then File.Delete(sFile)
    End Sub

    ' Deletes the scripts a failed compile named (049 frmBlockGASignals).
    Public Shared Sub DeleteFailedScripts(ByVal aErrors() As VBAErrorMsg, ByVal nType As enumVBAScriptType, ByVal sProject As String)
        For Each tError As VBAErrorMsg In aErrors
            GetInstance().DeleteScript(tError.sFileName, nType, sProject, False)
        Next
    End Sub

End Class
