' Builds Windows Forms controls at run time, either on this form or inside another container, and
' places each one at given pixel coordinates. Most control types have a pair of methods: one
' targets the form itself and forwards to one that takes a parent control. Most of them take the
' top coordinate by reference and move it down after placing the control, so a caller can lay out
' successive rows by passing the same variable again and again. Most methods catch errors through
' a filter that gathers native exception details before logging, and a function then returns
' Nothing. Help buttons keep a topic in their Tag and open it from a compiled help file when
' clicked.
Imports System.Runtime.InteropServices
Imports OTUtility2016
Imports OTUtility2016.modAppUtils
Imports DrasaDex.modOTError
Imports DrasaDex.modLocalize
Imports Editor

Public Class frmUI
    ''' <summary>
    ''' A name that begins with an underscore is not CLS-compliant, which is why this public
    ''' constant carries the attribute. It is passed as the category argument of every CProperty
    ''' attribute below.
    ''' </summary>
    <CLSCompliant(False)> Public Const _CATEGORY As String = "User Interface"
    ''' <summary>
    ''' Passed as the last argument of every CProperty attribute in this class.
    ''' </summary>
    Private Const _NAMESPACE As String = "moFrm"

    ''' <summary>
    ''' Click handler that AddHelpButton attaches to each help button it creates. The topic to show
    ''' is read from the clicked button's Tag rather than from a field, so any number of help
    ''' buttons can share this one handler.
    ''' </summary>
    Private Sub HelpClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The Object sender is converted implicitly to Button. Here it is the help button
            ' whose Click event fired.
            Dim b As System.Windows.Forms.Button = sender
            ' The help file path is AppPath with a fixed relative path appended. The topic is the
            ' string that AddHelpButton stored in Tag.
            CHTMLHelp.DisplayTopic(Me, AppPath & "\Manuals\OmniPilot_Help.chm", CType(b.Tag, String))
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' The When filter runs before the stack unwinds, which is why
            ' Marshal.GetExceptionPointers can still reach the native exception record at that
            ' point. The text the filter writes into sNativeExceptionInfo is appended to the
            ' logged stack trace. This handler passes True as the last LogError argument, while
            ' every other method here passes False. If the filter rejects the exception, it
            ' propagates to the caller unlogged.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Places a control the caller has already created on this form. It takes no running top, so
    ''' nothing is advanced. The control is added to the collection first and only then moved and
    ''' sized.
    ''' </summary>
    <CProperty("AddControl", "", _CATEGORY, "Control, Left, Top, Width, Height", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()>
    Public Sub AddControl(ByVal oControl As System.Windows.Forms.Control, ByVal nLeft As Int32, ByVal nTop As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32)
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Adding a control to a Controls collection takes it out of any container it was in
            ' before, so calling this on an existing control moves it to this form.
            Me.Controls.Add(oControl)
            oControl.Location = New Point(nLeft, nTop)
            oControl.Size = New Size(nWidth, nHeight)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level overload that forwards to the parent-taking overload with Me. nTop is passed
    ''' straight through by reference, so the caller's variable is advanced by the inner call. The
    ''' inner method already logs and returns Nothing for exceptions its filter accepts, so this
    ''' catch sees only exceptions that escape it.
    ''' </summary>
    <CProperty("AddLabel", "", _CATEGORY, "ParentControl, Left, Top, Width, Text, ", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
        Public Function AddLabel(ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal sText As String) As Label
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddLabel(Me, nLeft, nTop, nWidth, sText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        ' Reached only after an exception has been logged. The caller gets Nothing and nTop is
        ' left unchanged.
        Return Nothing
    End Function
    ''' <summary>
    ''' Creates a label 16 pixels high, 2 pixels below nTop, then advances nTop by a fixed row pitch
    ''' of 22. Example: with nTop = 10 the label spans y 12 to 28 and nTop becomes 32, so the next
    ''' row's label starts at 34.
    ''' </summary>
    <CProperty("AddLabel", "", _CATEGORY, "ParentControl, Left, Top, Width, Text, ", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddLabel(ByVal oParent As Control, ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal sText As String) As Label
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim l As New System.Windows.Forms.Label
            oParent.Controls.Add(l)
            ' The vertical offsets differ by control type. Labels and text boxes sit 2 pixels
            ' below the row top, check boxes 1, and radio buttons, combo boxes and other controls
            ' 0.
            l.Location = New System.Drawing.Point(nLeft, nTop + 2)
            l.Size = New System.Drawing.Size(nWidth, 16)
            l.Text = sText
            ' This runs only if every earlier step succeeded. A failure leaves the caller's row
            ' position unchanged.
            nTop = nTop + 22
            Return l
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder. It behaves the same way as the AddLabel forwarder, with nTop passed
    ''' through by reference.
    ''' </summary>
    <CProperty("AddTextBox", "", _CATEGORY, "ParentControl, Left, Top, Width, Text, ", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddTextBox(ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal sText As String) As TextBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddTextBox(Me, nLeft, nTop, nWidth, sText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same layout rule as AddLabel: the box is placed at nTop + 2 with a requested height of 16,
    ''' and the row advances by 22. Example: nTop = 40 puts the box at y 42 and returns nTop = 62.
    ''' </summary>
    <CProperty("AddTextBox", "", _CATEGORY, "ParentControl, Left, Top, Width, Text, ", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddTextBox(ByVal oParent As Control, ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal sText As String) As TextBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim tb As New TextBox
            oParent.Controls.Add(tb)
            tb.Location = New System.Drawing.Point(nLeft, nTop + 2)
            tb.Size = New System.Drawing.Size(nWidth, 16)
            tb.Text = sText
            nTop = nTop + 22
            Return tb
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder. The caller's nTop is advanced by the inner overload.
    ''' </summary>
    <CProperty("AddCheckBox", "", _CATEGORY, "LabelLeft, Left, Top, Width, Text, Checked", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddCheckBox(ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal sText As String, ByVal bChecked As Boolean) As CheckBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddCheckBox(Me, nLeft, nTop, nWidth, sText, bChecked)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Places the check box 1 pixel below the row top, sets its caption and initial state, and
    ''' advances the row by 22.
    ''' </summary>
    <CProperty("AddCheckBox", "", _CATEGORY, "ParentControl, Left, Top, Width, Text, Checked", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddCheckBox(ByVal oParent As Control, ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal sText As String, ByVal bChecked As Boolean) As CheckBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim cb As New CheckBox
            oParent.Controls.Add(cb)
            cb.Location = New Point(nLeft, nTop + 1)
            cb.Size = New Size(nWidth, 16)
            cb.Text = sText
            cb.Checked = bChecked
            nTop = nTop + 22
            Return cb
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder. Because it always uses Me as the parent, every radio button added
    ''' through it lands in the form's own container.
    ''' </summary>
    <CProperty("AddRadioButton", "", _CATEGORY, "Left, Top, Width, Text, Checked", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
        Public Function AddRadioButton(ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal sText As String, ByVal bChecked As Boolean) As RadioButton
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddRadioButton(Me, nLeft, nTop, nWidth, sText, bChecked)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Radio buttons placed in the same parent act as one group, where checking one clears the
    ''' others. To get separate groups, pass a different parent, such as a tab page from AddTabPage.
    ''' </summary>
    <CProperty("AddRadioButton", "", _CATEGORY, "ParentControl, Left, Top, Width, Text, Checked", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
        Public Function AddRadioButton(ByVal oParent As Control, ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal sText As String, ByVal bChecked As Boolean) As RadioButton
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim rb As New RadioButton
            oParent.Controls.Add(rb)
            rb.Location = New Point(nLeft, nTop)
            rb.Size = New Size(nWidth, 16)
            rb.Text = sText
            ' Setting Checked to True on a button that checks automatically clears any other
            ' checked radio button in the same parent. The most recently added checked button
            ' therefore wins.
            rb.Checked = bChecked
            nTop = nTop + 22
            Return rb
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike most methods here, the button methods take nTop ByVal and never advance it, and the
    ''' caller chooses the height. This pair has no error handling, so exceptions reach the caller.
    ''' </summary>
    <CProperty("AddButton", "", _CATEGORY, "Left, Top, Width, Height, Text, EventHandler", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddButton(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal sText As String, ByVal oDelegate As System.EventHandler) As Button
        Return AddButton(Me, nLeft, nTop, nWidth, nHeight, sText, oDelegate)
    End Function
    ''' <summary>
    ''' Creates a plain button and subscribes oDelegate to its Click event. Each click calls
    ''' oDelegate with the button as sender.
    ''' </summary>
    <CProperty("AddButton", "", _CATEGORY, "ParentControl, Left, Top, Width, Height, Text, EventHandler", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddButton(ByVal oParent As Control, ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal sText As String, ByVal oDelegate As System.EventHandler) As Button
        Dim b As New Button
        oParent.Controls.Add(b)
        b.Text = sText
        b.Location = New Point(nLeft, nTop)
        b.Size = New Size(nWidth, nHeight)
        AddHandler b.Click, oDelegate
        Return b
    End Function

    ''' <summary>
    ''' Form-level forwarder for a help button. The topic ID is stored on the button and resolved
    ''' only when it is clicked.
    ''' </summary>
    <CProperty("AddHelpButton", "", _CATEGORY, "Left, Top, Width, Height, HelpTopicID", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
        Public Function AddHelpButton(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal sHelpID As String) As Button
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddHelpButton(Me, nLeft, nTop, nWidth, nHeight, sHelpID)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Pairs a Tag with the shared HelpClicked handler. The topic string is kept on the control
    ''' itself, so no lookup table is needed.
    ''' </summary>
    <CProperty("AddHelpButton", "", _CATEGORY, "ParentControl, Left, Top, Width, Height, HelpTopicID", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
        Public Function AddHelpButton(ByVal oParent As Control, ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal sHelpID As String) As Button
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim b As New Button
            oParent.Controls.Add(b)
            ' The caption goes through TL before display. The ampersand marks the following letter
            ' as the button's keyboard access key.
            b.Text = TL("&Help")
            b.Location = New Point(nLeft, nTop)
            b.Size = New Size(nWidth, nHeight)
            ' HelpClicked reads this value back and passes it to CHTMLHelp.DisplayTopic as the
            ' topic.
            b.Tag = sHelpID
            AddHandler b.Click, AddressOf HelpClicked
            Return b
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder. The items array and the initial text are passed unchanged to the inner
    ''' overload.
    ''' </summary>
    <CProperty("AddComboBox", "", _CATEGORY, "Left, Top, Width, Items, Text", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddComboBox(ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal asList() As String, ByVal sText As String) As ComboBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddComboBox(Me, nLeft, nTop, nWidth, asList, sText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Creates a combo box at nTop with no offset, fills it, sets its text, and advances the row by
    ''' 22. Only the width is set, so the height stays at the control's default.
    ''' </summary>
    <CProperty("AddComboBox", "", _CATEGORY, "ParentControl, Left, Top, Width, Items, Text", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddComboBox(ByVal oParent As Control, ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal asList() As String, ByVal sText As String) As ComboBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim cb As New ComboBox
            oParent.Controls.Add(cb)
            cb.Location = New System.Drawing.Point(nLeft, nTop)
            cb.Width = nWidth
            cb.Items.AddRange(asList)
            ' Text is assigned after the items are added, so it is applied with the list already
            ' filled.
            cb.Text = sText
            ' DropDownList makes the box selection-only: the user can pick an item but cannot type
            ' free text.
            cb.DropDownStyle = ComboBoxStyle.DropDownList
            nTop = nTop + 22
            Return cb
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder. The caller's nTop ends up below the list box, however tall it is.
    ''' </summary>
    <CProperty("AddCheckedListBox", "", _CATEGORY, "ParentControl, Left, Width, Top, Items, Text", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
        Public Function AddCheckedListBox(ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal asList() As String, ByVal sText As String) As CheckedListBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddCheckedListBox(Me, nLeft, nTop, nWidth, asList, sText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike the fixed 22-pixel rows, this advances nTop by the list box's own height. No height
    ''' is set here, so that is the control's default height, and the next row starts directly below
    ''' it with no gap.
    ''' </summary>
    <CProperty("AddCheckedListBox", "", _CATEGORY, "ParentControl, Left, Width, Top, Items, Text", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
        Public Function AddCheckedListBox(ByVal oParent As Control, ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal asList() As String, ByVal sText As String) As CheckedListBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim clb As New CheckedListBox
            oParent.Controls.Add(clb)
            clb.Location = New System.Drawing.Point(nLeft, nTop)
            clb.Width = nWidth
            clb.Items.AddRange(asList)
            clb.Text = sText
            ' A single click toggles an item's check mark instead of first selecting the item.
            clb.CheckOnClick = True
            ' Long item strings can be scrolled into view horizontally instead of being cut off at
            ' nWidth.
            clb.HorizontalScrollbar = True
            nTop = nTop + clb.Height
            Return clb
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder. The caller's nTop advances by 22 through the inner overload.
    ''' </summary>
    <CProperty("AddDateTimePicker", "", _CATEGORY, "ParentControl, Left, Width, Top, Date/Time", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddDateTimePicker(ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal dDate As Date) As DateTimePicker
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddDateTimePicker(Me, nLeft, nTop, nWidth, dDate)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Creates a date/time picker at nTop with no vertical offset, gives it dDate as its value, and
    ''' advances the row by 22.
    ''' </summary>
    <CProperty("AddDateTimePicker", "", _CATEGORY, "ParentControl, Left, Width, Top, Date/Time", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddDateTimePicker(ByVal oParent As Control, ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal dDate As Date) As DateTimePicker
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim dtp As New DateTimePicker
            oParent.Controls.Add(dtp)
            dtp.Location = New System.Drawing.Point(nLeft, nTop)
            dtp.Width = nWidth
            ' The Time format shows only the time of day, but the date part of dDate is still kept
            ' in Value.
            dtp.Format = System.Windows.Forms.DateTimePickerFormat.Time
            ' Value is assigned after Format. DateTimePicker rejects values outside its MinDate to
            ' MaxDate range with an exception, which then goes through the catch below.
            dtp.Value = dDate
            nTop = nTop + 22
            Return dtp
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder. nTop is taken by reference, but neither overload changes it.
    ''' </summary>
    <CProperty("AddTab", "", _CATEGORY, "ParentControl, Left, Top Width, Height", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddTab(ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As TabControl
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddTab(Me, nLeft, nTop, nWidth, nHeight)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Creates an empty TabControl of the given size. nTop is not advanced, so a caller that keeps
    ''' placing rows below it must add nHeight itself.
    ''' </summary>
    <CProperty("AddTab", "", _CATEGORY, "ParentControl, Left, Top, Width, Height", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddTab(ByVal oParent As Control, ByVal nLeft As Integer, ByRef nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As TabControl
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim ctl As New TabControl
            oParent.Controls.Add(ctl)
            ctl.Location = New System.Drawing.Point(nLeft, nTop)
            ctl.Size = New System.Drawing.Size(nWidth, nHeight)
            Return ctl
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds a page to the given TabControl and captions it. The returned page can be passed as
    ''' oParent to the other methods to fill that tab, and the TabControl sizes its pages to its
    ''' display area.
    ''' </summary>
    <CProperty("AddTabPage", "", _CATEGORY, "ParentControl, Text", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddTabPage(ByVal oTabControl As TabControl, ByVal sText As String) As TabPage
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim pg As New TabPage
            oTabControl.Controls.Add(pg)
            pg.Text = sText
            Return pg
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder for a labelled text box on one row.
    ''' </summary>
    <CProperty("AddLabelTextBox", "", _CATEGORY, "LabelLeft, TextLeft, Top, TextWidth, LabelText, TextboxText", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddLabelTextBox(ByVal nLblLeft As Integer, ByVal nTxtLeft As Integer, ByRef nTop As Integer, ByVal nTxtWidth As Integer, ByVal sLabelText As String, ByVal sTextboxText As String) As TextBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddLabelTextBox(Me, nLblLeft, nTxtLeft, nTop, nTxtWidth, sLabelText, sTextboxText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a label and a text box on one row and returns only the text box; the label reference
    ''' is not kept. The label fills the space between the two left edges minus a 4-pixel gap.
    ''' Example: nLblLeft = 8 and nTxtLeft = 120 give a label 108 wide ending 4 pixels before the
    ''' box.
    ''' </summary>
    <CProperty("AddLabelTextBox", "", _CATEGORY, "ParentControl, LabelLeft, TextLeft, TextWidth, Top, LabelText, TextboxText", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddLabelTextBox(ByVal oParent As Control, ByVal nLblLeft As Integer, ByVal nTxtLeft As Integer, ByRef nTop As Integer, ByVal nTxtWidth As Integer, ByVal sLabelText As String, ByVal sTextboxText As String) As TextBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The parentheses around nTop pass a copy to the ByRef parameter, so the label's own
            ' 22-pixel advance is thrown away. Without them the row would advance twice and the
            ' text box would land one row lower.
            AddLabel(oParent, nLblLeft, (nTop), nTxtLeft - nLblLeft - 4, sLabelText)
            ' Only this call advances the caller's nTop, so the pair uses exactly one 22-pixel
            ' row.
            Return AddTextBox(oParent, nTxtLeft, nTop, nTxtWidth, sTextboxText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Form-level forwarder for a labelled combo box on one row.
    ''' </summary>
    <CProperty("AddLabelComboBox", "", _CATEGORY, "LabelLeft, ComboBoxLeft, Top, ComboBoxWidth, LabelText, ComboItems, ComboText", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddLabelComboBox(ByVal nLblLeft As Integer, ByVal nCmbLeft As Integer, ByRef nTop As Integer, ByVal nCmbWidth As Integer, ByVal sLabelText As String, ByVal asList() As String, ByVal sText As String) As ComboBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return AddLabelComboBox(Me, nLblLeft, nCmbLeft, nTop, nCmbWidth, sLabelText, asList, sText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same layout as AddLabelTextBox: the label is sized to end 4 pixels before the combo box and
    ''' is not returned. The label sits at nTop + 2 and the combo box at nTop.
    ''' </summary>
    <CProperty("AddLabelComboBox", "", _CATEGORY, "ParentControl, LabelLeft, ComboBoxLeft, Top, ComboBoxWidth, LabelText, ComboItems, ComboText", "", "", CProperty.enuLongsShorts.eGlobal, _NAMESPACE), COTLanguageFunctions()> _
    Public Function AddLabelComboBox(ByVal oParent As Control, ByVal nLblLeft As Integer, ByVal nCmbLeft As Integer, ByRef nTop As Integer, ByVal nCmbWidth As Integer, ByVal sLabelText As String, ByVal asList() As String, ByVal sText As String) As ComboBox
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The parenthesised nTop keeps the label from advancing the row, so the following
            ' AddComboBox call is the only one that moves it by 22.
            AddLabel(oParent, nLblLeft, (nTop), nCmbLeft - nLblLeft - 4, sLabelText)
            Return AddComboBox(oParent, nCmbLeft, nTop, nCmbWidth, asList, sText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs InitializeComponent to set up the form's designed layout. The Add methods can then
    ''' place more controls on the form at run time.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
