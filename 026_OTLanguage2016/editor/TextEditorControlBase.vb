Imports System.IO

' A script/formula editor over a WinForms RichTextBox: text, files, clipboard, undo, indents and
' comment blocks, caret and scroll positions as the IDE and the formula builders use them.
Public Class TextEditorControlBase
    Inherits UserControl

    ''' <summary>
    ''' AcceptsTab makes Tab insert a tab instead of moving focus. With WordWrap off, the box's line
    ''' indices match the lines split on line feeds in EditSelectedLines and the caret properties.
    ''' </summary>
    Protected ReadOnly moBox As New RichTextBox With {.Dock = DockStyle.Fill, .AcceptsTab = True, .WordWrap = False, .DetectUrls = False, .Font = New Font(FontFamily.GenericMonospace, 9.75F)}
    Private ReadOnly moArea As TextAreaControl
    Private ReadOnly moDocument As DocumentInfo
    Private ReadOnly moProperties As New EditorProperties
    Public Property IsIconBarVisible As Boolean
    Public Property ShowLineNumbers As Boolean = True
    Public Property ShowVRuler As Boolean
    Public Property ShowHRuler As Boolean
    ''' <summary>
    ''' Shadows the control's own border so that setting it styles the inner text box.
    ''' </summary>
    Public Shadows Property BorderStyle As BorderStyle
        Get
            Return moBox.BorderStyle
        End Get
        Set(value As BorderStyle)
            moBox.BorderStyle = value
        End Set
    End Property

    ''' <summary>
    ''' The box must exist before the wrapper classes, which all hold a reference to it. Its
    ''' TextChanged is raised again as this control's event.
    ''' </summary>
    Public Sub New()
        Controls.Add(moBox)
        moArea = New TextAreaControl(moBox)
        moDocument = New DocumentInfo(moBox)
        AddHandler moBox.TextChanged, Sub(s, e) OnTextChanged(e)
    End Sub

    Public Overrides Property Text As String
        Get
            Return moBox.Text
        End Get
        Set(value As String)
            ' Null is stored as an empty string.
            moBox.Text = If(value, "")
        End Set
    End Property

    Public Property IsReadOnly As Boolean
        Get
            Return moBox.ReadOnly
        End Get
        Set(value As Boolean)
            moBox.ReadOnly = value
        End Set
    End Property

    Public ReadOnly Property ActiveTextAreaControl As TextAreaControl
        Get
            Return moArea
        End Get
    End Property

    Public ReadOnly Property Document As DocumentInfo
        Get
            Return moDocument
        End Get
    End Property

    Public ReadOnly Property TextEditorProperties As EditorProperties
        Get
            Return moProperties
        End Get
    End Property

    Public Function GetCurrentText() As String
        Return moBox.Text
    End Function

    Public Function LoadFile(ByVal sFileName As String, ByVal nEncoding As Integer, ByVal bAutoLoadHighlighting As Boolean) As String
        ' A missing file loads as empty text. ReadAllText picks the encoding from a byte-order
        ' mark and otherwise reads UTF-8.
        moBox.Text = If(File.Exists(sFileName), File.ReadAllText(sFileName), "")
        ' Clearing the undo history keeps Undo from restoring the previous document.
        moBox.ClearUndo()
        Return moBox.Text
    End Function

    Public Sub SaveFile(ByVal sFileName As String)
        ' WriteAllText writes UTF-8 and replaces any existing file.
        File.WriteAllText(sFileName, moBox.Text)
    End Sub

    Public Sub NewFile()
        moBox.Clear()
        moBox.ClearUndo()
    End Sub

    Public Sub InsertText(ByVal sText As String)
        ' Replaces the selection, or inserts at the caret when nothing is selected. A read-only
        ' box is left unchanged.
        If Not moBox.ReadOnly Then moBox.SelectedText = sText
    End Sub

    Public Sub CutText()
        moBox.Cut()
    End Sub

    Public Sub CopyText()
        moBox.Copy()
    End Sub

    Public Sub PasteText()
        moBox.Paste()
    End Sub

    Public Sub Delete()
        If Not moBox.ReadOnly Then moBox.SelectedText = ""
    End Sub

    Public Sub SelectAll()
        moBox.SelectAll()
    End Sub

    Public Sub Undo()
        moBox.Undo()
    End Sub

    Public Sub Redo()
        moBox.Redo()
    End Sub

    Public Sub AddCommentBlock()
        ' Prefixes an apostrophe at column 0 of each selected line, including blank lines.
        EditSelectedLines(Function(s) "'" & s)
    End Sub

    Public Sub RemoveCommentBlock()
        ' Removes only the first apostrophe, and only when it is the line's first non-blank
        ' character, so indentation is kept: "  'x" becomes "  x".
        EditSelectedLines(Function(s) If(s.TrimStart.StartsWith("'"), s.Remove(s.IndexOf("'"c), 1), s))
    End Sub

    Public Sub IncreaseLineIndent()
        EditSelectedLines(Function(s) vbTab & s)
    End Sub

    Public Sub DecreaseLineIndent()
        ' Removes one tab, otherwise four spaces, otherwise all leading spaces. "  x" becomes "x".
        EditSelectedLines(Function(s) If(s.StartsWith(vbTab), s.Substring(1), If(s.StartsWith("    "), s.Substring(4), s.TrimStart(" "c))))
    End Sub

    ' Applies an edit to every line the selection touches and selects the edited lines.
    Private Sub EditSelectedLines(ByVal delEdit As Func(Of String, String))
        If moBox.ReadOnly Then Exit Sub
        Dim nFirst As Integer = moBox.GetLineFromCharIndex(moBox.SelectionStart)
        ' The last selected character is used rather than the selection end, so a selection that
        ' stops at the start of a line does not pull that line in. An empty selection edits only
        ' the caret's line.
        Dim nLast As Integer = moBox.GetLineFromCharIndex(moBox.SelectionStart + Math.Max(moBox.SelectionLength - 1, 0))
        ' The RichTextBox separates lines with line feeds only, so splitting on vbLf gives the
        ' same line indices as GetLineFromCharIndex.
        Dim asLines() As String = moBox.Text.Split({vbLf}, StringSplitOptions.None)
        For nLine As Integer = nFirst To Math.Min(nLast, asLines.Length - 1)
            asLines(nLine) = delEdit(asLines(nLine))
        Next
        ' The whole text is replaced, so the caret and the previous selection are lost. They are
        ' rebuilt below.
        moBox.Text = String.Join(vbLf, asLines)
        Dim nStart As Integer = moBox.GetFirstCharIndexFromLine(nFirst)
        ' Selects from the start of the first edited line to the start of the line after the last
        ' one, so the trailing line feed is included. For the final line the selection runs to the
        ' end of the text.
        moBox.Select(nStart, Math.Max(0, If(nLast + 1 < asLines.Length, moBox.GetFirstCharIndexFromLine(nLast + 1), moBox.TextLength) - nStart))
    End Sub

    ''' <summary>
    ''' The Caret and SelectionManager wrappers read and move the same text box directly.
    ''' </summary>
    Public Class TextAreaControl
        Private ReadOnly moBox As RichTextBox
        Public ReadOnly Caret As CaretInfo
        Public ReadOnly SelectionManager As SelectionInfo
        ''' <summary>
        ''' These only hold the values set on them. They do not read or move the box's scroll bars.
        ''' </summary>
        Public ReadOnly HScrollBar As New ScrollInfo
        Public ReadOnly VScrollBar As New ScrollInfo

        Friend Sub New(ByVal oBox As RichTextBox)
            moBox = oBox
            Caret = New CaretInfo(oBox)
            SelectionManager = New SelectionInfo(oBox)
        End Sub

        Public Sub ScrollToCaret()
            moBox.ScrollToCaret()
        End Sub
    End Class

    ' Caret position as zero-based line and column.
    Public Class CaretInfo
        Private ReadOnly moBox As RichTextBox
        Friend Sub New(ByVal oBox As RichTextBox)
            moBox = oBox
        End Sub

        Public Property Line As Integer
            Get
                Return moBox.GetLineFromCharIndex(moBox.SelectionStart)
            End Get
            Set(value As Integer)
                Dim nStart As Integer = moBox.GetFirstCharIndexFromLine(Math.Max(0, Math.Min(value, moBox.Lines.Length - 1)))
                moBox.Select(Math.Max(nStart, 0), 0)
            End Set
        End Property

        Public Property Column As Integer
            Get
                ' Offset of the caret from the first character of its line.
                Return moBox.SelectionStart - moBox.GetFirstCharIndexOfCurrentLine()
            End Get
            Set(value As Integer)
                Dim nStart As Integer = moBox.GetFirstCharIndexOfCurrentLine()
                Dim nLine As Integer = moBox.GetLineFromCharIndex(nStart)
                ' Guards a caret line that has no entry in Lines, which then counts as having
                ' length 0.
                Dim nLength As Integer = If(nLine < moBox.Lines.Length, moBox.Lines(nLine).Length, 0)
                ' The column is clamped to the line length, so column 50 on "abc" puts the caret
                ' after the "c".
                moBox.Select(nStart + Math.Max(0, Math.Min(value, nLength)), 0)
            End Set
        End Property
    End Class

    Public Class SelectionInfo
        Private ReadOnly moBox As RichTextBox
        Friend Sub New(ByVal oBox As RichTextBox)
            moBox = oBox
        End Sub

        Public ReadOnly Property HasSomethingSelected As Boolean
            Get
                Return moBox.SelectionLength > 0
            End Get
        End Property

        Public Sub ClearSelection()
            ' Drops the selection and leaves the caret at its start.
            moBox.Select(moBox.SelectionStart, 0)
        End Sub
    End Class

    Public Class ScrollInfo
        Public Property Minimum As Integer
        Public Property Maximum As Integer
        Public Property Value As Integer
    End Class

    Public Class DocumentInfo
        Private ReadOnly moBox As RichTextBox
        Public ReadOnly UndoStack As UndoInfo
        Friend Sub New(ByVal oBox As RichTextBox)
            moBox = oBox
            UndoStack = New UndoInfo(oBox)
        End Sub

        Public Property [ReadOnly] As Boolean
            Get
                Return moBox.ReadOnly
            End Get
            Set(value As Boolean)
                moBox.ReadOnly = value
            End Set
        End Property

        Public ReadOnly Property TotalNumberOfLines As Integer
            Get
                ' An empty box reports one line, since the editor still shows one.
                Return Math.Max(1, moBox.Lines.Length)
            End Get
        End Property
    End Class

    Public Class UndoInfo
        Private ReadOnly moBox As RichTextBox
        Friend Sub New(ByVal oBox As RichTextBox)
            moBox = oBox
        End Sub

        Public ReadOnly Property CanUndo As Boolean
            Get
                Return moBox.CanUndo
            End Get
        End Property

        Public ReadOnly Property CanRedo As Boolean
            Get
                Return moBox.CanRedo
            End Get
        End Property
    End Class

    Public Class EditorProperties
        ''' <summary>
        ''' Default column of the vertical ruler.
        ''' </summary>
        Public Property VerticalRulerRow As Integer = 80
    End Class
End Class
