Imports System.IO
Imports System.Reflection

' The editor with the formula language: reads the language functions (members marked
' COTLanguageFunctions, named by their CProperty) from the language assemblies it is given and
' offers them as completions.
Public Class TextEditorControl
    Inherits TextEditorControlBase

    ''' <summary>
    ''' Split on single spaces into one keyword per entry. IsValidKeyWord compares against it
    ''' without regard to case.
    ''' </summary>
    Private Shared ReadOnly msVBKeywords() As String = ("AddHandler AddressOf Alias And AndAlso As Boolean ByRef Byte ByVal Call Case Catch CBool CByte CChar CDate CDbl CDec Char CInt Class CLng CObj Const Continue CSByte CShort CSng CStr CType CUInt CULng CUShort Date Decimal Declare Default Delegate Dim DirectCast Do Double Each Else ElseIf End Enum Erase Error Event Exit False Finally For Friend Function Get GetType Global GoTo Handles If Implements Imports In Inherits Integer Interface Is IsNot Let Lib Like Long Loop Me Mod Module MustInherit MustOverride MyBase MyClass Namespace Narrowing New Next Not Nothing NotInheritable NotOverridable Object Of On Operator Option Optional Or OrElse Overloads Overridable Overrides ParamArray Partial Private Property Protected Public RaiseEvent ReadOnly ReDim REM RemoveHandler Resume Return SByte Select Set Shadows Shared Short Single Static Step Stop String Structure Sub SyncLock Then Throw To True Try TryCast TypeOf UInteger ULong UShort Using Variant Wend When While Widening With WithEvents WriteOnly Xor").Split(" "c)
    ''' <summary>
    ''' Shared by every editor instance, so a language loaded by one editor is offered by all of
    ''' them. Keys ignore case, so a later member with the same name replaces the earlier entry, and
    ''' the sorted order is the order of the completion list.
    ''' </summary>
    Private Shared ReadOnly mcolFunctions As New SortedDictionary(Of String, CProperty)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mbIntellisense As Boolean
    ''' <summary>
    ''' The completion list is a hidden child of this control. Intellisense fills it, positions it
    ''' and shows it over the text box.
    ''' </summary>
    Private ReadOnly moList As New ListBox With {.Visible = False, .Height = 120, .Width = 220}

    Public Sub New()
        MyClass.New(False, "", New String() {}, False, False)
    End Sub

    Public Sub New(ByVal bIntellisense As Boolean, ByVal sDllPath As String, ByVal sLanguageDll As String, ByVal bShowLineNumbers As Boolean, ByVal bShowVRuler As Boolean)
        MyClass.New(bIntellisense, sDllPath, New String() {sLanguageDll}, bShowLineNumbers, bShowVRuler)
    End Sub

    ''' <summary>
    ''' Leading slashes are trimmed so that Path.Combine does not treat the DLL name as rooted and
    ''' drop the folder. "bin" with "\Lang.dll" gives "bin\Lang.dll". A null folder leaves the name
    ''' relative.
    ''' </summary>
    Public Sub New(ByVal bIntellisense As Boolean, ByVal sDllPath As String, ByVal asLanguageDlls() As String, ByVal bShowLineNumbers As Boolean, ByVal bShowVRuler As Boolean)
        mbIntellisense = bIntellisense
        ShowLineNumbers = bShowLineNumbers
        ShowVRuler = bShowVRuler
        For Each sDll As String In asLanguageDlls
            If Not String.IsNullOrEmpty(sDll) Then LoadLanguage(Path.Combine(If(sDllPath, ""), sDll.TrimStart("\"c, "/"c)))
        Next
        ' The base constructor has already added the text box, so BringToFront makes the list draw
        ' over it.
        Controls.Add(moList)
        moList.BringToFront()
        AddHandler moBox.KeyDown, AddressOf Box_KeyDown
        AddHandler moList.DoubleClick, Sub(s, e) AcceptCompletion()
    End Sub

    ' Adds the language functions of an assembly (by file, else by name already loaded).
    Public Shared Sub LoadLanguage(ByVal sAssemblyPath As String)
        Dim oAssembly As Assembly = Nothing
        Try
            If File.Exists(sAssemblyPath) Then
                oAssembly = Assembly.LoadFrom(sAssemblyPath)
            Else
                Dim sName As String = Path.GetFileNameWithoutExtension(sAssemblyPath)
                oAssembly = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) String.Equals(a.GetName().Name, sName, StringComparison.OrdinalIgnoreCase))
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        If oAssembly IsNot Nothing Then AddLanguage(oAssembly)
    End Sub

    Public Shared Sub AddLanguage(ByVal oAssembly As Assembly)
        Dim aoTypes() As Type
        Try
            aoTypes = oAssembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            ' If some types cannot be loaded, the loadable ones are still scanned rather than
            ' losing the whole assembly.
            aoTypes = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        ' The dictionary is shared and may be read by other editors, so additions are serialised.
        SyncLock mcolFunctions
            For Each oType As Type In aoTypes
                For Each oMember As MemberInfo In oType.GetMembers(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance)
                    If Not oMember.IsDefined(GetType(COTLanguageFunctions), False) Then Continue For
                    Dim oProp As CProperty = oMember.GetCustomAttribute(Of CProperty)()
                    ' The key is the member's own name, not CProperty.Name. Overloads therefore
                    ' collapse into one entry. A member marked without a CProperty gets a bare
                    ' CProperty named after it.
                    mcolFunctions(oMember.Name) = If(oProp, New CProperty(oMember.Name))
                Next
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' This is the dictionary's live key collection, not a copy, so it grows as more languages
    ''' load.
    ''' </summary>
    Public Shared ReadOnly Property LanguageFunctions As ICollection(Of String)
        Get
            Return mcolFunctions.Keys
        End Get
    End Property

    ' True where the name is reserved: a Visual Basic keyword or a function of a loaded language.
    Public Shared Function IsValidKeyWord(ByVal sName As String) As Boolean
        ' Blank input counts as not reserved. Otherwise the trimmed name is checked both ways
        ' without regard to case.
        If String.IsNullOrWhiteSpace(sName) Then Return False
        sName = sName.Trim()
        Return msVBKeywords.Contains(sName, StringComparer.OrdinalIgnoreCase) OrElse mcolFunctions.ContainsKey(sName)
    End Function

    ' Shows the completion list for the word before the caret.
    Public Sub Intellisense()
        ' Exits only when intellisense is off and no functions are loaded. With functions loaded,
        ' the list still opens when bIntellisense is False.
        If Not mbIntellisense AndAlso mcolFunctions.Count = 0 Then Exit Sub
        If Not moBox.Focused Then Exit Sub
        ' An empty word, as when the caret follows a space, matches every function name.
        Dim sWord As String = CurrentWord()
        moList.BeginUpdate()
        moList.Items.Clear()
        For Each sName As String In mcolFunctions.Keys
            If sName.StartsWith(sWord, StringComparison.OrdinalIgnoreCase) Then moList.Items.Add(sName)
        Next
        moList.EndUpdate()
        If moList.Items.Count = 0 Then moList.Visible = False : Exit Sub
        ' Uses the character before the caret so the position is of existing text. Index 0 is used
        ' at the very start.
        Dim oPos As Point = moBox.GetPositionFromCharIndex(Math.Max(0, moBox.SelectionStart - 1))
        ' Places the list one text line below the caret, clamped so it stays inside the control.
        ' On a 200-pixel-wide control the 220-pixel list sits at X = 0.
        moList.Location = New Point(Math.Min(oPos.X, Math.Max(0, Width - moList.Width)), Math.Min(oPos.Y + moBox.Font.Height + 2, Math.Max(0, Height - moList.Height)))
        moList.SelectedIndex = 0
        moList.Visible = True
    End Sub

    ''' <summary>
    ''' Walks back from the caret over letters, digits and underscores. With "x = ma_1" before the
    ''' caret, the word is "ma_1". Any selected text is ignored.
    ''' </summary>
    Private Function CurrentWord() As String
        Dim nEnd As Integer = moBox.SelectionStart
        Dim nStart As Integer = nEnd
        While nStart > 0 AndAlso (Char.IsLetterOrDigit(moBox.Text(nStart - 1)) OrElse moBox.Text(nStart - 1) = "_"c)
            nStart -= 1
        End While
        Return moBox.Text.Substring(nStart, nEnd - nStart)
    End Function

    Private Sub AcceptCompletion()
        If moList.SelectedItem Is Nothing Then Exit Sub
        Dim sWord As String = CurrentWord()
        ' Selects the partial word just before the caret so the chosen name replaces it instead of
        ' being appended to it.
        moBox.Select(moBox.SelectionStart - sWord.Length, sWord.Length)
        moBox.SelectedText = CStr(moList.SelectedItem)
        moList.Visible = False
        moBox.Focus()
    End Sub

    Private Sub Box_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Ctrl+Space opens the list. SuppressKeyPress keeps the space from being typed.
        If e.Control AndAlso e.KeyCode = Keys.Space Then
            Intellisense() : e.SuppressKeyPress = True
        ElseIf moList.Visible Then
            Select Case e.KeyCode
                ' Suppressing the key keeps Enter or Tab from also inserting a line break or tab
                ' after the completion.
                Case Keys.Enter, Keys.Tab : AcceptCompletion() : e.SuppressKeyPress = True
                Case Keys.Escape : moList.Visible = False : e.SuppressKeyPress = True
                Case Keys.Down : moList.SelectedIndex = Math.Min(moList.SelectedIndex + 1, moList.Items.Count - 1) : e.SuppressKeyPress = True
                Case Keys.Up : moList.SelectedIndex = Math.Max(moList.SelectedIndex - 1, 0) : e.SuppressKeyPress = True
            End Select
        End If
    End Sub
End Class
