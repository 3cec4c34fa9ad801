' Supplies the VB.Net, pound-directive and plotting code snippets that a ctlFormulaBuildingBlocks
' control offers, and returns either the annotated or the bare text of one snippet. Each private
' helper builds blocks from four strings: a category, a display name, a text whose parenthesised
' placeholders name each part, and a bare skeleton. It adds them to a SortedList keyed by
' ShortName. The public entry points create a fresh list, fill it through one or more helpers,
' then pass the whole list to AddBuildingBlocks in a single call. Exceptions that
' FilterNativeException accepts are logged by the handler and not rethrown.
Imports System.Runtime.InteropServices
Imports OTVBA2016
Imports DrasaDex.modOTError

Partial Public Class CFormulaBuildingBlockOmniLanguage
    Inherits CFormulaBuildingBlock

    ''' <summary>
    ''' Category strings given as the first constructor argument: the pound directives use
    ''' msDEFAULTCATEGORY, the plot calls use msPLOTCATEGORY and the statement templates use
    ''' msVBNETCATEGORY.
    ''' </summary>
    Friend Const msDEFAULTCATEGORY = "OmniLanguage"
    Friend Const msPLOTCATEGORY = "Plotting"
    Friend Const msVBNETCATEGORY As String = "VB.Net"

    ''' <summary>
    ''' The result depends only on bAddDefaultParams: True returns LongFormula and False returns
    ''' ShortFormula, whatever the other three flags hold.
    ''' </summary>
    Public Overrides Function GetBlockText(ByVal bUseLongName As Boolean, ByVal bAddDefaultParams As Boolean, ByVal bCodeOnly As Boolean, ByVal bAddDataParam As Boolean) As String
        Const sPROCEDURE As String = "CFormulaBuildingBlockOmniLanguage.GetBlockText"

        ' sFormula starts empty and is handed to the filter. Whatever it holds when the handler
        ' runs is appended to the logged stack under the native exception header.
        Dim sFormula As String = String.Empty

        Try
            If bAddDefaultParams Then
                GetBlockText = Me.LongFormula
            Else
                GetBlockText = Me.ShortFormula
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFormula)
            ' The handler runs only when the filter returned True. The filter is evaluated before
            ' the stack unwinds, which is why Marshal.GetExceptionPointers can still read the
            ' exception. On this path the result was never assigned, so the function returns
            ' Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFormula, False)
        End Try
    End Function
    '''**************************************************************************************************
    '''
    '''**************************************************************************************************
    Public Shared Sub AddOmniLanguage(ByVal oControl As ctlFormulaBuildingBlocks)
        Const sPROCEDURE As String = "CFormulaBuildingBlockOmniLanguage.AddOmniLanguage"

        Dim sFormula As String = String.Empty

        Try
            ' A new list on every call, so each call builds fresh block objects. SortedList keeps
            ' entries in key order, not Add order, so "Dim Single" from the VB.Net helper sorts
            ' ahead of "Plot(Name, Value)" even if the plotting helper ran first.
            Dim colBlocks As SortedList = New SortedList

            ' All three helpers fill the same list, so a ShortName used by two of them makes
            ' SortedList.Add throw ArgumentException at the second Add.
            AddOmniLanguageVBNet(colBlocks)
            AddOmniLanguagePound(colBlocks)
            AddOmniLanguagePlotting(colBlocks)

            ' Reached only after every Add has succeeded. An exception above skips this call, so
            ' the control gets either the full set or nothing from this call.
            oControl.AddBuildingBlocks(colBlocks)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFormula)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFormula, False)
        End Try
    End Sub
    '''**************************************************************************************************
    '''
    '''**************************************************************************************************
    Public Shared Sub AddOmniPilotLanguage(ByVal oControl As ctlFormulaBuildingBlocks)
        Const sPROCEDURE As String = "CFormulaBuildingBlockOmniLanguage.AddOmniPilotLanguage"

        Dim sFormula As String = String.Empty

        Try
            Dim colBlocks As SortedList = New SortedList

            ' Fills the list with the eleven VB.Net statement blocks only. Unlike AddOmniLanguage,
            ' it leaves out the pound directives and plot calls.
            AddOmniLanguageVBNet(colBlocks)

            oControl.AddBuildingBlocks(colBlocks)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sFormula)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFormula, False)
        End Try
    End Sub
    '''**************************************************************************************************
    '''
    '''**************************************************************************************************
    Private Shared Sub AddOmniLanguageVBNet(ByVal colBlocks As SortedList)
        ' One local is reused for every block, but each New makes a fresh instance, so the list
        ' holds distinct objects.
        Dim oFatBlock As CFormulaBuildingBlockOmniLanguage

        'Dim variable As Single
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "Dim Single", vbTab & "Dim (variable name) As Single" & vbCrLf, vbTab & "Dim  As Single" & vbCrLf)
        ' The key is the block's ShortName. SortedList.Add throws ArgumentException when that key
        ' is already present, so every ShortName in this helper must differ.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Dim variable As Integer
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "Dim Integer", vbTab & "Dim (variable name) As Integer" & vbCrLf, vbTab & "Dim  As Integer" & vbCrLf)
        ' Both Dim blocks start with a tab and end with vbCrLf, so they insert as a whole indented
        ' line. The IIF block below has neither because it is an expression placed inside a line.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Return (If)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "IIF", "IIF( (condition), (true part), (false part) )", "IIF()")
        ' The annotated form names the condition, true part and false part in order, while the
        ' bare form keeps only IIF with empty parentheses.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'If Condition Then
        'Statements
        'Else
        'Statements
        'End If
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "If Then Else", vbTab & "If (condition) Then" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Else" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "End If" & vbCrLf, vbTab & "If Then" & vbCrLf & vbCrLf & vbTab & "Else" & vbCrLf & vbCrLf & vbTab & "End If" & vbCrLf)
        ' In the bare skeleton each vbCrLf pair leaves an empty line. It renders as a tabbed "If
        ' Then", an empty line, a tabbed "Else", an empty line, then a tabbed "End If".
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'If Condition Then
        'Statements
        'ElseIf
        'Statements
        'Else
        'Statements
        'End If
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "If Then ElseIf Else", vbTab & "If (condition) Then" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "ElseIf (condition) Then" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Else" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "End If" & vbCrLf, vbTab & "If Then" & vbCrLf & vbCrLf & vbTab & "ElseIf Then" & vbCrLf & vbCrLf & vbTab & "Else" & vbCrLf & vbCrLf & vbTab & "End If" & vbCrLf)
        ' The extra ElseIf branch gets its own ShortName, "If Then ElseIf Else", which keeps it
        ' from colliding with the plain If block's key.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Dim i As Integer
        'For i=0 To 100
        'Statements
        'Next i
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "For Loop", vbTab & "For (variable) = (initial value) To (end value)" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Next" & vbCrLf, vbTab & "For To" & vbCrLf & vbCrLf & vbTab & "Next" & vbCrLf)
        ' The annotated For text carries three placeholders: the variable, the initial value and
        ' the end value. The bare one keeps only the For and To keywords and the Next line.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'While Condition
        'Statements
        'End While
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "While", vbTab & "While (condition)" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "End While" & vbCrLf, vbTab & "While" & vbCrLf & vbCrLf & vbTab & "End While" & vbCrLf)
        ' "While" and "Do While Loop" are separate keys even though both test the condition before
        ' the body runs.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Do While Condition
        'Statements
        'Loop
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "Do While Loop", vbTab & "Do While (condition)" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Loop" & vbCrLf, vbTab & "Do While" & vbCrLf & vbCrLf & vbTab & "Loop" & vbCrLf)
        ' Pre-test Do form: the condition follows Do, so the body may never run.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Do
        'Statements
        'Loop While Condition
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "Do Loop While", vbTab & "Do" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Loop While (condition)" & vbCrLf, vbTab & "Do" & vbCrLf & vbCrLf & vbTab & "Loop While" & vbCrLf)
        ' Post-test form: the condition sits after Loop in both texts, so the body runs once
        ' before the first check. The key differs from "Do While Loop" only in word order, which
        ' is enough for SortedList to keep both.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Do Until Condition
        'Statements
        'Loop
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "Do Until Loop", vbTab & "Do Until (condition)" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Loop" & vbCrLf, vbTab & "Do Until" & vbCrLf & vbCrLf & vbTab & "Loop" & vbCrLf)
        ' Until forms loop while the condition is False, the reverse of the While forms. This one
        ' tests before the body.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'Do
        'Statements
        'Loop Until Condition
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msVBNETCATEGORY, "Do Loop Until", vbTab & "Do" & vbCrLf & vbTab & vbTab & "' statements" & vbCrLf & vbTab & "Loop Until (condition)" & vbCrLf, vbTab & "Do" & vbCrLf & vbCrLf & vbTab & "Loop Until" & vbCrLf)
        ' The eleventh and last block of this helper, the post-test Until loop.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)
    End Sub
    '''**************************************************************************************************
    '''
    '''**************************************************************************************************
    Private Shared Sub AddOmniLanguagePound(ByVal colBlocks As SortedList)
        ' Pound directives go under msDEFAULTCATEGORY.
        Dim oFatBlock As CFormulaBuildingBlockOmniLanguage

        '#Indicator
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msDEFAULTCATEGORY, "#Indicator", "#Indicator" & vbCrLf, "#Indicator" & vbCrLf)
        ' For #Indicator the annotated and bare texts are the same string, so GetBlockText returns
        ' the same text whatever bAddDefaultParams is.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        '#System
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msDEFAULTCATEGORY, "#System", "#System" & vbCrLf, "#System" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        '#Stop
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msDEFAULTCATEGORY, "#Stop", "#Stop" & vbCrLf, "#Stop" & vbCrLf)
        ' #Stop is the last directive that takes no arguments. The #PARAM blocks below list their
        ' arguments only in the annotated text.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        '#Param("ParameterName", DefaultValue, MinView, MaxView, Optimize, MinOpt, MaxOpt, Increment)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msDEFAULTCATEGORY, "#Param Value", "#PARAM ""(parameter name)"", (default value)" & vbCrLf, "#PARAM" & vbCrLf)
        ' The doubled quotes put literal quote marks around the parameter-name placeholder, so the
        ' inserted text shows the name as a quoted string.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        '#Param("ParameterName", DefaultValue, MinView, MaxView, Optimize, MinOpt, MaxOpt, Increment)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msDEFAULTCATEGORY, "#Param Value, Display", "#PARAM ""(parameter name)"", (default value), (minimum display value), (maximum display value)" & vbCrLf, "#PARAM" & vbCrLf)
        ' All three #PARAM blocks share the bare text "#PARAM" plus vbCrLf. Their different
        ' ShortNames are what let them sit side by side in the list.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        '#Param("ParameterName", DefaultValue, MinView, MaxView, Optimize, MinOpt, MaxOpt, Increment)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msDEFAULTCATEGORY, "#Param Value, Display, Optimization", "#PARAM ""(parameter name)"", (default value), (minimum display value), (maximum display value), (default optimized (True/False), (default minimum optimization value), (default maximum optimization value), (default increment value)" & vbCrLf, "#PARAM" & vbCrLf)
        ' Eight placeholders follow the order given in the comment above: name, default, display
        ' minimum and maximum, optimize flag, optimization minimum and maximum, and increment.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)
    End Sub
    '''**************************************************************************************************
    '''
    '''**************************************************************************************************
    Private Shared Sub AddOmniLanguagePlotting(ByVal colBlocks As SortedList)
        ' Adds twenty-three plotting blocks, mostly families of three that add a color and then a
        ' width argument to the same call.
        Dim oFatBlock As CFormulaBuildingBlockOmniLanguage

        'PlotName (Name, value)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "Plot(Name, Value)", "Plot( ""(line name)"", (value) )" & vbCrLf, "Plot()" & vbCrLf)
        ' Plot comes with two, three and four arguments. All three share the bare text "Plot()"
        ' and are told apart only by their ShortNames.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotName (Name, value, Color)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "Plot(Name, Value, Color)", "Plot( ""(line name)"", (value), (color) )" & vbCrLf, "Plot()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PLot(Name, Value, Color, Line Width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "Plot(Name, Value, Color, LineWidth)", "Plot( ""(line name)"", (value), (color), (width) )" & vbCrLf, "Plot()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotPriceName (Name, value)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotPrice(Name, Value)", "PlotPrice( ""(line name)"", (value) )" & vbCrLf, "PlotPrice()" & vbCrLf)
        ' PlotPrice repeats the Plot pattern: a quoted line name, a value, then optional color and
        ' width.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotPriceName (Name, value, Color)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotPrice(Name, Value, Color)", "PlotPrice( ""(line name)"", (value), (color) )" & vbCrLf, "PlotPrice()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotPrice(Name, Value, Color, Line Width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotPrice(Name, Value, Color, LineWidth)", "PlotPrice( ""(line name)"", (value), (color), (width) )" & vbCrLf, "PlotPrice()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotVolume (Name, value)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotVolume(Name, Value)", "PlotVolume( ""(line name)"", (value) )" & vbCrLf, "PlotVolume()" & vbCrLf)
        ' PlotVolume repeats the same three arities with the bare text "PlotVolume()".
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotVolume (Name, value, Color)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotVolume(Name, Value, Color)", "PlotVolume( ""(line name)"", (value), (color) )" & vbCrLf, "PlotVolume()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotVolume(Name, value, Color, Line Width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotVolume(Name, Value, Color, LineWidth)", "PlotVolume( ""(line name)"", (value), (color), (width) )" & vbCrLf, "PlotVolume()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotTrendLine(Name, Start_X, Start_Y, End_X, End_Y)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotTrendLine(Name, X1, Y1, X2, Y2)", "PlotTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2) )" & vbCrLf, "PlotTrendLine()" & vbCrLf)
        ' Trend lines take a quoted name and two points, X1,Y1 to X2,Y2, before the optional color
        ' and width.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotTrendLine(Name, Start_X, Start_Y, End_X, End_Y, Color)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotTrendLine(Name, X1, Y1, X2, Y2, Color)", "PlotTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2), (color))" & vbCrLf, "PlotTrendLine()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotTrendLine(Name, Start_X, Start_Y, End_X, End_Y, Color, Width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotTrendLine(Name, X1, Y1, X2, Y2, Color, LineWidth)", "PlotTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2), (color), (width))" & vbCrLf, "PlotTrendLine()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotPriceTrendLine(Name, Start_X, Start_Y, End_X, End_Y)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotPriceTrendLine(Name, X1, Y1, X2, Y2)", "PlotPriceTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2) )" & vbCrLf, "PlotPriceTrendLine()" & vbCrLf)
        ' The price trend-line family mirrors PlotTrendLine argument for argument.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotPriceTrendLine(Name, Start_X, Start_Y, End_X, End_Y, Color)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotPriceTrendLine(Name, X1, Y1, X2, Y2, Color)", "PlotPriceTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2), (color))" & vbCrLf, "PlotPriceTrendLine()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotPriceTrendLine(Name, Start_X, Start_Y, End_X, End_Y, Color, Width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotPriceTrendLine(Name, X1, Y1, X2, Y2, Color, LineWidth)", "PlotPriceTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2), (color), (width))" & vbCrLf, "PlotPriceTrendLine()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotVolumeTrendLine(Name, Start_X, Start_Y, End_X, End_Y)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotVolumeTrendLine(Name, X1, Y1, X2, Y2)", "PlotVolumeTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2) )" & vbCrLf, "PlotVolumeTrendLine()" & vbCrLf)
        ' The volume trend-line family also mirrors PlotTrendLine.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotVolumeTrendLine(Name, Start_X, Start_Y, End_X, End_Y, Color)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotVolumeTrendLine(Name, X1, Y1, X2, Y2, Color)", "PlotVolumeTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2), (color))" & vbCrLf, "PlotVolumeTrendLine()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotVolumeTrendLine(Name, Start_X, Start_Y, End_X, End_Y, Color, Width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotVolumeTrendLine(Name, X1, Y1, X2, Y2, Color, LineWidth)", "PlotVolumeTrendLine( ""(line name)"", (X1), (Y1), (X2), (Y2), (color), (width))" & vbCrLf, "PlotVolumeTrendLine()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotHist(name, double Value, double BaseLevel, color, width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotHist(Name, Value, BaseLevel)", "PlotHist( ""(line name)"", (value), (baseLevel) )" & vbCrLf, "PlotHist()" & vbCrLf)
        ' PlotHist adds a base level after the value, ahead of the optional color and width.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotHist(name, double Value, double BaseLevel, color, width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotHist(Name, Value, BaseLevel, Color)", "PlotHist( ""(line name)"", (value), (baseLevel), (color)  )" & vbCrLf, "PlotHist()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotHist(name, double Value, double BaseLevel, color, width)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotHist(Name, Value, BaseLevel, Color, LineWidth)", "PlotHist( ""(line name)"", (value), (baseLevel), (color), (width) )" & vbCrLf, "PlotHist()" & vbCrLf)
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'SetScale(Min, Max)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "SetScales(MinScale, MaxScale)", "SetScales( (minScale), (maxScale) )" & vbCrLf, "SetScales()" & vbCrLf)
        ' SetScales is the only plotting block with no line name, just a minimum and a maximum
        ' scale.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)

        'PlotLabel(String)
        oFatBlock = New CFormulaBuildingBlockOmniLanguage(msPLOTCATEGORY, "PlotLabel(Value)", "PlotLabel( (value))" & vbCrLf, "PlotLabel()" & vbCrLf)
        ' The PlotLabel value placeholder has no quotes around it, unlike the quoted line names
        ' above, so the inserted text passes the value as written.
        colBlocks.Add(oFatBlock.ShortName, oFatBlock)
    End Sub
End Class
