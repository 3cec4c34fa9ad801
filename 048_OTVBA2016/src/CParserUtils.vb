Imports System.Text.RegularExpressions

' Pretty formatting of script code: keywords and language functions get their defined spelling (outside strings and comments).
Public Class CParserUtils

    ''' <summary>
    ''' The list is split on single spaces into one array entry per word; the spelling of each entry
    ''' is what PrettyFormat writes back, whatever case the code used.
    ''' </summary>
    Private Shared ReadOnly msVBKeywords() As String = ("AddHandler AddressOf And AndAlso As Boolean ByRef Byte ByVal Call Case Catch CBool CByte CChar CDate CDbl CDec Char CInt Class CLng CObj Const Continue CShort CSng CStr CType Date Decimal Declare Default Delegate Dim DirectCast Do Double Each Else ElseIf End Enum Erase Error Event Exit False Finally For Friend Function Get GetType Global GoTo Handles If Implements Imports In Inherits Integer Interface Is IsNot Let Lib Like Long Loop Me Mod Module MustInherit MustOverride MyBase MyClass Namespace New Next Not Nothing Object Of On Operator Option Optional Or OrElse Overloads Overridable Overrides ParamArray Partial Private Property Protected Public RaiseEvent ReadOnly ReDim RemoveHandler Resume Return Select Set Shadows Shared Short Single Static Step Stop String Structure Sub SyncLock Then Throw To True Try TryCast TypeOf Until Using When While With WithEvents WriteOnly Xor").Split(" "c)

    ' The words PrettyFormat spells: VB keywords and the editor's language functions.
    Public Shared Function InitPrettyFormat(ByVal oEditor As Editor.TextEditorControl) As String()
        ' The language functions come from the shared TextEditorControl.LanguageFunctions, not
        ' from oEditor. Distinct with OrdinalIgnoreCase keeps the first occurrence, so a keyword's
        ' spelling wins over a language function that differs only in case.
        Return msVBKeywords.Concat(Editor.TextEditorControl.LanguageFunctions).Distinct(StringComparer.OrdinalIgnoreCase).ToArray()
    End Function

    Public Shared Function PrettyFormat(ByVal asKeywords() As String, ByVal sCode As String) As String
        ' Lookup ignores case while the stored value keeps the canonical spelling, so "dim" and
        ' "DIM" both map to "Dim"; a later duplicate in asKeywords overwrites an earlier one.
        Dim colWords As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each s As String In asKeywords
            colWords(s) = s
        Next
        ' Strings and comments are matched first and kept; other words are looked up.
        Return Regex.Replace(sCode, """[^""\r\n]*""|'[^\r\n]*|\b[A-Za-z_]\w*\b", Function(m As Match)
                                                                            Dim sWord As String = Nothing
                                                                            ' The regex scans left to right, so a word inside a
                                                                            ' string literal or after an apostrophe is consumed
                                                                            ' by the first two alternatives. Those matches start
                                                                            ' with a quote or apostrophe, so they skip the
                                                                            ' lookup. For example, in `if x = "then"` only "if"
                                                                            ' becomes "If".
                                                                            If Char.IsLetter(m.Value(0)) OrElse m.Value(0) = "_"c Then
                                                                                If colWords.TryGetValue(m.Value, sWord) Then Return sWord
                                                                            End If
                                                                            ' Identifiers not in the table, and all strings and
                                                                            ' comments, come back unchanged.
                                                                            Return m.Value
                                                                        End Function)
    End Function

End Class
