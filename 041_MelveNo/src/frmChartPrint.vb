' Presents a modal chart-printing dialog that collects which chart sections to print, color,
' chartbook scope, data range and page width, seeding its controls from the "Chart Printing" INI
' section and writing them back when the user confirms. Edit is the entry point: it calls
' Initialize to adapt the layout to the print mode and load saved values, then shows the form and
' reports whether OK was pressed. cmdOK_Click runs ValidateData before SaveData, so invalid input
' keeps the dialog open and nothing is stored. TranslateForm supplies localized captions and
' tooltips, choosing the OK tooltip from chkPCD.Enabled.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTProcess2016
Imports OTUtility2016

''' <summary>
''' The two GUIDs are the COM class and interface identifiers for this form, so COM clients that
''' bind to them depend on these exact values.
''' </summary>
<ComClass("3F855BC7-C22C-4506-A1E7-66851F46C73A", "4EFC0BAA-9EA8-4BE6-A134-EDFFD5B9F912")> _
    Public Class frmChartPrint
    Inherits frmBase

    ''' <summary>
    ''' Single chart shows sections, date range and width; chartbook shows only the chartbook frame;
    ''' auto mode shows sections and date range but locks the section choice and disables the
    ''' visible range.
    ''' </summary>
    Public Enum enuPrintMode
        enuPMODE_SINGLE_CHART = 1
        enuPMODE_CHARTBOOK = 2
        enuPMODE_AUTO_MODE = 3
    End Enum

    ''' <summary>
    ''' Initialize and SaveData read and write the keys below under this section, so a key must
    ''' match in both places for a setting to round-trip.
    ''' </summary>
    Public Const INI_SECT_CHART_PRINT As String = "Chart Printing"

    Public Const INI_ITEM_RANGEVIS As String = "RangeVis"
    Public Const INI_ITEM_RANGEABS As String = "RangeAbs"
    Public Const INI_ITEM_RANGELEN As String = "RangeLen"
    Public Const INI_ITEM_RANGEBEG As String = "RangeBeg"
    Public Const INI_ITEM_RANGEEND As String = "RangeEnd"
    Public Const INI_ITEM_PRINTPCD As String = "PrintPCD"
    Public Const INI_ITEM_PRINTSID As String = "PrintSID"
    Public Const INI_ITEM_WIDTHOPT As String = "WidthOpt"
    Public Const INI_ITEM_WIDTHPGS As String = "WidthPgs"
    ''' <summary>
    ''' Stores whether "current page" was chosen; Initialize inverts it to set optChartbookPagesAll.
    ''' </summary>
    Public Const INI_ITEM_PRINTCB As String = "ChartBook"
    Public Const INI_ITEM_PRINTINCOLOR As String = "PrintInColor"

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    ''' <summary>
    ''' Returns True only when the user closes the dialog with OK; an exception accepted by
    ''' FilterNativeException is logged with native details and Edit returns its default False.
    ''' </summary>
    Public Function Edit(ByVal nPrintMode As enuPrintMode, _
                         ByVal sCaption As String, _
                         ByVal nPeriodicity As enuPeriodicity, _
                         ByVal nCompression As Short, _
                         ByVal dLeftDate As Date, _
                         ByVal dRightDate As Date) As Boolean
        Dim sNativeErrDescr As String = String.Empty
        
        Try

            Call Initialize(nPrintMode, sCaption, nPeriodicity, nCompression, dLeftDate, dRightDate)

            ' ShowDialog blocks until the form closes; only cmdOK_Click sets DialogResult.OK, and
            ' only after validation and saving succeed.
            Edit = (Me.ShowDialog = DialogResult.OK)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeErrDescr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrDescr, False)
        End Try

    End Function

    ''' <summary>
    ''' Configures control visibility and enabled state for the print mode, then fills the controls
    ''' from saved INI values, falling back to defaults derived from the chart's periodicity and the
    ''' market date.
    ''' </summary>
    Private Sub Initialize(ByVal nPrintMode As enuPrintMode, _
                           ByVal sCaption As String, _
                           ByVal nPeriodicity As enuPeriodicity, _
                           ByVal nCompression As Short, _
                           ByVal dLeftDate As Date, _
                           ByVal dRightDate As Date)

        Dim dBegin As Date
        Dim dEnd As Date
        Dim dMktDT As Date
        Dim nPeriodicityOut As enuPeriodicity
        Dim nCompressionOut As Short
        Dim nLen As Integer
        Dim oTP As INSTradePeriodPC

        Me.Text = TIIf(Len(sCaption) > 0, TL("Print Chart '%1'", sCaption), TL("Print Chart"))
        optColor.Checked = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_PRINTINCOLOR, False)

        'If we are asked to print a single chart then show the pertinent object
        fraChartBookPrinting.Visible = (nPrintMode = enuPrintMode.enuPMODE_CHARTBOOK)
        ' Chartbook mode hides the sections and date range frames; the width frame appears only
        ' for a single chart, so auto mode hides it as well and ValidateData then skips the pages
        ' check.
        fraChartSections.Visible = (nPrintMode <> enuPrintMode.enuPMODE_CHARTBOOK)
        fraDateRange.Visible = (nPrintMode <> enuPrintMode.enuPMODE_CHARTBOOK)
        fraChartWidth.Visible = (nPrintMode = enuPrintMode.enuPMODE_SINGLE_CHART)

        chkPCD.Checked = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_PRINTPCD, True)
        chkSID.Checked = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_PRINTSID, True)

        ' In chartbook mode the signals box is forced off whatever the stored PrintSID value says.
        If (nPrintMode = enuPrintMode.enuPMODE_CHARTBOOK) Then
            'removed user setting as it wasnt flexible enough
            'and the setting was being inherited by other pages in the
            'chartbook.
            chkSID.Checked = False
        End If

        ' Auto mode forces chart on and signals off and disables both boxes, so the user cannot
        ' change them and SaveData skips writing them, leaving the stored preferences untouched.
        If nPrintMode = enuPrintMode.enuPMODE_AUTO_MODE Then
            chkPCD.Checked = True
            chkSID.Checked = False

            chkPCD.Enabled = False
            chkSID.Enabled = False

        End If

        optVisible.Enabled = (nPrintMode <> enuPrintMode.enuPMODE_AUTO_MODE)
        lblBeginVisible.Enabled = (nPrintMode <> enuPrintMode.enuPMODE_AUTO_MODE)
        lblEndVisible.Enabled = (nPrintMode <> enuPrintMode.enuPMODE_AUTO_MODE)
        lblFromVisible.Enabled = (nPrintMode <> enuPrintMode.enuPMODE_AUTO_MODE)
        lblToVisible.Enabled = (nPrintMode <> enuPrintMode.enuPMODE_AUTO_MODE)

        ' In auto mode the stored RangeVis value is not applied, because the visible option is
        ' disabled.
        If nPrintMode <> enuPrintMode.enuPMODE_AUTO_MODE Then
            optVisible.Checked = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_RANGEVIS, True)
        End If

        ' The stored absolute choice is applied only when the visible option is not selected.
        If Not optVisible.Checked Then
            optAbsolute.Checked = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_RANGEABS, False)
        End If

        ' With no saved value the relative length defaults to 90 bars.
        nLen = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_RANGELEN, 90)
        txtLength.Text = nLen.ToString

        ' Converts the chart's periodicity and compression to their base values, gets the default
        ' trade period for them and takes the market date in that period, so bar counting below
        ' runs in that period's bars.
        Call CProfile.GetBasePeriodicity(nPeriodicity, nCompression, nPeriodicityOut, nCompressionOut, Nothing)
        oTP = goTradePeriodMgr.DefaultTP(nPeriodicityOut, nCompressionOut)
        dMktDT = CProcessUtils.GetMarketDateTP(oTP)

        ' Passing -nLen yields the date nLen bars before the market date; with the default 90 it
        ' is the date 90 bars back, matching the "bars back from market date" label.
        dBegin = oTP.DateBarsAfter(dMktDT, -nLen)

        'use previous range as default for absolute range
        dBegin = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_RANGEBEG, dBegin)
        txtBegin.Text = dBegin.ToString

        ' The end date defaults to the market date unless a RangeEnd was saved.
        dEnd = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_RANGEEND, dMktDT)
        txtEnd.Text = dEnd.ToString

        ' The visible-range labels show the left and right dates passed in by the caller, which
        ' are the chart's current bounds.
        lblBeginVisible.Text = dLeftDate
        lblEndVisible.Text = dRightDate

        optOptimizeSignalWidth.Checked = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_WIDTHOPT, False)
        txtPages.Text = goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, _
                                                INI_ITEM_WIDTHPGS, 1).ToString

        ' Inverts the ChartBook flag, so a stored True selects the other option, "current page",
        ' rather than "all pages".
        optChartbookPagesAll.Checked = Not (goGlobals.goIni.LoadData(INI_SECT_CHART_PRINT, INI_ITEM_PRINTCB, False))

        ' Chartbook mode cuts the form off just below the Print Setup button and auto mode just
        ' below the date range frame, adding caption height plus a 10-unit margin; single chart
        ' mode keeps the designer height.
        If nPrintMode = enuPrintMode.enuPMODE_CHARTBOOK Then
            Me.Height = cmdPrintSetup.Top + cmdPrintSetup.Height + OTUtility2016.modAppUtils.GetCaptionHeight(System.Windows.Forms.FormBorderStyle.FixedDialog) + 10
        ElseIf nPrintMode = enuPrintMode.enuPMODE_AUTO_MODE Then
            Me.Height = fraDateRange.Top + fraDateRange.Height + OTUtility2016.modAppUtils.GetCaptionHeight(System.Windows.Forms.FormBorderStyle.FixedDialog) + 10
        End If


    End Sub

    ''' <summary>
    ''' Called only from cmdOK_Click after ValidateData passes; writes every option back to the INI
    ''' section so the next Initialize starts from these choices.
    ''' </summary>
    Private Sub SaveData()

        ' Disabled boxes, as in auto mode, are not saved, so forced values never overwrite the
        ' user's own choice.
        If chkPCD.Enabled Then goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, _
                                                        INI_ITEM_PRINTPCD, _
                                                        chkPCD.Checked)
        If chkSID.Enabled Then goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, _
                                                        INI_ITEM_PRINTSID, _
                                                        chkSID.Checked)

        goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, INI_ITEM_PRINTCB, optChartbookPageCurrent.Checked)
        goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, INI_ITEM_PRINTINCOLOR, optColor.Checked)

        goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, INI_ITEM_RANGEVIS, optVisible.Checked)
        goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, INI_ITEM_RANGEABS, optAbsolute.Checked)
        ' The length and the two dates are saved only when their text parses, so bad text in an
        ' unused field keeps the previously stored value.
        If IsNumeric(txtLength.Text) Then goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, INI_ITEM_RANGELEN, CInt(txtLength.Text))

        If IsDate(txtBegin.Text) Then
            goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, _
                                     INI_ITEM_RANGEBEG, _
                                     CDate(txtBegin.Text))
        End If

        If IsDate(txtEnd.Text) Then
            goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, _
                                     INI_ITEM_RANGEEND, _
                                     CDate(txtEnd.Text))
        End If

        goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, _
                                 INI_ITEM_WIDTHOPT, _
                                 optOptimizeSignalWidth.Checked)
        goGlobals.goIni.SaveData(INI_SECT_CHART_PRINT, _
                                 INI_ITEM_WIDTHPGS, _
                                 CInt(txtPages.Text))

    End Sub

    ''' <summary>
    ''' Shows a message and returns the default False at the first failed check; returns True only
    ''' when every check for the visible frames passes, and hidden frames are not checked.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If fraDateRange.Visible Then
            If optRelative.Checked Then
                ' Empty text fails IsNumeric, so a blank length is rejected here even though
                ' txtLength_KeyPress lets only digits be typed.
                If Not IsNumeric(txtLength.Text) Then
                    Call MsgBox(TL("Relative data range needs to be" & _
                                   " numeric!"), _
                                MsgBoxStyle.Exclamation, _
                                TL("Invalid 'bars back' value."))
                    Exit Function
                End If
            End If
            ' Both absolute dates must parse as dates, checked in order From then To, so only the
            ' first bad one is reported.
            If optAbsolute.Checked Then
                If Not IsDate(txtBegin.Text) Then
                    Call MsgBox(TL("Enter a valid date for" & _
                                   " 'Absolute From Date'."), _
                                MsgBoxStyle.Exclamation, _
                                TL("Invalid 'From' Date"))
                    Exit Function
                End If
                If Not IsDate(txtEnd.Text) Then
                    Call MsgBox(TL("Enter a valid date for" & _
                                   " 'Absolute To Date'."), _
                                MsgBoxStyle.Exclamation, _
                                TL("Invalid 'To' Date"))
                    Exit Function
                End If
            End If
        End If

        ' The pages count is checked only when the width frame is shown, which Initialize does
        ' only in single chart mode.
        If fraChartWidth.Visible Then
            If Not IsNumeric(txtPages.Text) Then
                Call MsgBox(TL("Number of pages wide needs to be numeric!"), _
                            MsgBoxStyle.Exclamation, _
                            TL("Invalid Pages Wide"))
                Exit Function
            End If
        End If

        ValidateData = True
    End Function

    ''' <summary>
    ''' Lets through digits and control characters such as Backspace and drops every other key, so
    ''' '-' or '.' can never be typed into the length.
    ''' </summary>
    Private Sub txtLength_KeyPress( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles txtLength.KeyPress
        Dim sNativeErrDescr As String = String.Empty
        
        Try

            ' Select Case True runs the first branch whose expression is True; the empty first
            ' branch accepts the key, and any other key is marked handled so the text box ignores
            ' it.
            Select Case True
                Case Char.IsDigit(e.KeyChar), Char.IsControl(e.KeyChar)
                Case Else
                    e.Handled = True
            End Select

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeErrDescr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrDescr, True)
        End Try

    End Sub

    ''' <summary>
    ''' A failed validation exits with the dialog still open and nothing saved; setting DialogResult
    ''' to OK closes the modal form and makes Edit return True.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim sNativeErrDescr As String = String.Empty
        
        Try

            If Not ValidateData() Then Exit Sub
            Call SaveData()
            Me.DialogResult = DialogResult.OK

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeErrDescr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrDescr, True)
        End Try

    End Sub

    Private Sub cmdPrintSetup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrintSetup.Click
        Dim sNativeErrDescr As String = String.Empty
        
        Try

            ' Delegates to the shared process callback to edit printer settings; the dialog stays
            ' open afterwards.
            goOTProcessCallback.EditPrintSetup()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeErrDescr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrDescr, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sets localized text for every caption and tooltip through TL.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
        cmdPrintSetup.Text = TL("&Print Setup")

        fraChartSections.Text = TL("Chart Sections")
        chkPCD.Text = TL("Chart")
        chkSID.Text = TL("Signals")

        fraColorOptions.Text = TL("Color Options")
        optBlackWhite.Text = TL("Black & White")
        optColor.Text = TL("Color")

        fraChartBookPrinting.Text = TL("Chartbook Printing")
        optChartbookPageCurrent.Text = TL("Current Chartbook Page")
        optChartbookPagesAll.Text = TL("All Chartbook Pages")

        fraDateRange.Text = TL("Data Range")
        optRelative.Text = TL("Relative")
        optAbsolute.Text = TL("Absolute")
        optVisible.Text = TL("Visible")
        lblBarsBack.Text = TL("bars back from market date.")
        lblFromAbsolute.Text = TL("From:")
        lblToAbsolute.Text = TL("To:")
        lblFromVisible.Text = TL("From:")
        lblToVisible.Text = TL("To:")

        fraChartWidth.Text = TL("Chart Width")
        optPagesWide.Text = TL("Pages Wide:")
        optOptimizeSignalWidth.Text = TL("Optimize for signal width.")

        ' Initialize disables chkPCD only in auto mode, where OK just accepts the settings, so the
        ' tooltip there reads "Accept the changes" instead of "Print the chart(s)".
        If chkPCD.Enabled Then
            Me.ToolTip1.SetToolTip(cmdOK, TL("Print the chart(s)."))
        Else
            Me.ToolTip1.SetToolTip(cmdOK, TL("Accept the changes."))
        End If


        Me.ToolTip1.SetToolTip(cmdCancel, TL("Cancel"))
        Me.ToolTip1.SetToolTip(cmdPrintSetup, TL("Change the printer setup."))

        Me.ToolTip1.SetToolTip(chkPCD, TL("Print the price area of the chart," & _
                                          " and the vote line."))
        Me.ToolTip1.SetToolTip(chkSID, TL("Print the complete signals area."))

        Me.ToolTip1.SetToolTip(optBlackWhite, TL("Print in black and white."))
        Me.ToolTip1.SetToolTip(optColor, TL("Print in color."))

        Me.ToolTip1.SetToolTip(optChartbookPageCurrent, TL("Print the charts in the" & _
                                                           " current chartbook page."))
        Me.ToolTip1.SetToolTip(optChartbookPagesAll, TL("print all the charts in all" & _
                                                        " chartbook pages."))

        Me.ToolTip1.SetToolTip(optRelative, TL("Print the chart with the specified" & _
                                               " number of bars."))
        Me.ToolTip1.SetToolTip(optAbsolute, TL("Print the chart with the specified" & _
                                               " date range."))
        Me.ToolTip1.SetToolTip(optVisible, TL("Print the chart as it is currently" & _
                                              " visible."))

        Me.ToolTip1.SetToolTip(txtLength, TL("Set the number of bars to print."))
        Me.ToolTip1.SetToolTip(txtBegin, TL("Set the begin date of the date range" & _
                                            " to print."))
        Me.ToolTip1.SetToolTip(txtEnd, TL("Set the end date of the date range to" & _
                                          " print."))

        Me.ToolTip1.SetToolTip(optPagesWide, TL("Print the chart on the specified" & _
                                                " number of pages."))
        Me.ToolTip1.SetToolTip(optOptimizeSignalWidth, TL("Automatically determine" & _
                                                          " the best number of pages" & _
                                                          " to print for signal" & _
                                                          " visibility."))
        Me.ToolTip1.SetToolTip(txtPages, TL(""))

    End Sub

End Class
