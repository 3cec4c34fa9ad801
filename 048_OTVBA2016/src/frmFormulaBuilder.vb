Imports DrasaDex
Imports OTLanguage2016

' The formula builder: the formula in the language editor, the symbol it is meant for, and Check
' (compiles the formula; evaluates it on the current symbol where one is loaded). OK, Apply and
' Cancel hand the formula to the caller through their events.
Public Class frmFormulaBuilder
    Inherits Form

    ''' <summary>
    ''' Each of these events carries a snapshot built by EventArgs() at the moment of the click.
    ''' </summary>
    Public Event OKButtonClick(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)
    Public Event ApplyButtonClick(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)
    Public Event CancelButtonClick(ByVal sender As Object, ByVal e As FormulaBuilderEventArgs)

    ''' <summary>
    ''' This field and the next three are not used by the form itself; they are only copied into the
    ''' event arguments.
    ''' </summary>
    Public LongCondition As Boolean
    Public Timeframe As OTUtility2016.CPeriod
    Public TradingSession As enuTradingSession
    Public UseCurrentSessionOnly As Boolean
    Private mnUserType As Editor.Enums.UserType
    Private ReadOnly moEditor As New Editor.TextEditorControl(True, "", GetType(CLanguageLib).Assembly.Location, False, False) With {.Dock = DockStyle.Fill}
    Private ReadOnly txtSymbol As New TextBox With {.Width = 90}
    Private ReadOnly lblSymbol As New Label With {.Text = "Symbol", .AutoSize = True}
    Private ReadOnly lblResult As New Label With {.AutoSize = True}
    Private ReadOnly cmdCheck As New Button With {.Text = "Check"}
    Private ReadOnly cmdSaveToLibrary As New Button With {.Text = "Save..."}
    Private ReadOnly cmdApply As New Button With {.Text = "Apply"}
    Private ReadOnly cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
    Private ReadOnly cmdCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' Set by any change to the editor text; cleared by the FormulaText setter and after Apply, but
    ''' not by OK.
    ''' </summary>
    Private mbDirty As Boolean

    Public Sub New()
        Size = New Size(640, 400)
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        ' In a RightToLeft flow the first control added sits rightmost, so from left to right the
        ' row reads Symbol, the symbol box, Check, Save..., Apply, OK, Cancel.
        pnlButtons.Controls.AddRange({cmdCancel, cmdOK, cmdApply, cmdSaveToLibrary, cmdCheck, txtSymbol, lblSymbol})
        Dim pnlResult As New Panel With {.Dock = DockStyle.Bottom, .Height = 22}
        pnlResult.Controls.Add(lblResult)
        ' The bottom panels are added after the Fill editor and so are docked first; pnlButtons,
        ' added last, sits at the very bottom with the result row above it.
        Controls.Add(moEditor) : Controls.Add(pnlResult) : Controls.Add(pnlButtons)
        ' Enter triggers OK and Esc triggers Cancel. Because both buttons have a DialogResult, a
        ' modal form closes after the click handler runs.
        AcceptButton = cmdOK : CancelButton = cmdCancel
        AddHandler moEditor.TextChanged, Sub(s, e) mbDirty = True
        AddHandler cmdCheck.Click, Sub(s, e) lblResult.Text = CheckFormula()
        AddHandler cmdOK.Click, Sub(s, e) RaiseEvent OKButtonClick(Me, EventArgs())
        ' Apply reports IsDirty as it was before the click, then treats the current text as
        ' applied.
        AddHandler cmdApply.Click, Sub(s, e)
                                       RaiseEvent ApplyButtonClick(Me, EventArgs())
                                       mbDirty = False
                                   End Sub
        AddHandler cmdCancel.Click, Sub(s, e) RaiseEvent CancelButtonClick(Me, EventArgs())
    End Sub

    Public Sub Initialize(ByVal sTitle As String, ByVal nUserType As Editor.Enums.UserType)
        Text = sTitle : mnUserType = nUserType
    End Sub

    Public Property FormulaText As String
        Get
            Return moEditor.Text
        End Get
        Set(value As String)
            ' Assigning the editor text raises TextChanged, which sets mbDirty, so the flag is
            ' cleared afterwards; the order of the two statements matters.
            moEditor.Text = value : mbDirty = False
        End Set
    End Property

    Public Property Symbol As String
        Get
            Return txtSymbol.Text
        End Get
        Set(value As String)
            txtSymbol.Text = value
        End Set
    End Property

    Public WriteOnly Property ShowSaveToLibraryButton As Boolean
        Set(value As Boolean)
            cmdSaveToLibrary.Visible = value
        End Set
    End Property

    Public WriteOnly Property ShowApplyButton As Boolean
        Set(value As Boolean)
            cmdApply.Visible = value
        End Set
    End Property

    Public WriteOnly Property SetApplyButton As Boolean
        Set(value As Boolean)
            ' This only enables or disables the button; ShowApplyButton controls whether it is
            ' visible.
            cmdApply.Enabled = value
        End Set
    End Property

    Public WriteOnly Property ShowSymbolButton As Boolean
        Set(value As Boolean)
            txtSymbol.Visible = value : lblSymbol.Visible = value
        End Set
    End Property

    Public Property ShowTimeframes As Boolean

    ' Compiles the formula and, where a symbol is loaded, evaluates it: the last value, else the error.
    Public Function CheckFormula() As String
        Dim sError As String = ""
        ' Compiling follows CVBAIndicator's rules, so a plain expression gets "Return " put in
        ' front of it.
        Dim oMethod = CVBAIndicator.Compile(FormulaText, sError)
        If oMethod Is Nothing Then Return sError
        ' With no loaded symbol only the compile is checked.
        If _modMain.SymbolData Is Nothing OrElse _modMain.SymbolData.NumRec = 0 Then Return "The formula compiles."
        Dim afOut() As Single = Nothing
        ' Nothing is passed as the library, so Evaluate uses a new OTIndi2016.CIndicatorLib.
        If Not CVBAIndicator.Evaluate(oMethod, _modMain.SymbolData, Nothing, afOut, sError) Then Return sError
        ' The last bar's value is shown; with 500 bars this is afOut(499), prefixed by the symbol
        ' and a colon.
        Return _modMain.SymbolData.Symbol & ": " & afOut(afOut.Length - 1).ToString()
    End Function

    ''' <summary>
    ''' Inside this class, EventArgs() means this function, not the System type, which is how the
    ''' button handlers above build their arguments.
    ''' </summary>
    Private Function EventArgs() As FormulaBuilderEventArgs
        Return New FormulaBuilderEventArgs With {.FormulaText = FormulaText, .IsDirty = mbDirty, .Symbol = Symbol, .Timeframe = Timeframe, .TradingSession = TradingSession, .UseCurrentSessionOnly = UseCurrentSessionOnly}
    End Function
End Class
