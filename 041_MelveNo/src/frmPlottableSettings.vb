' Runs a modal dialog that edits a plottable's parameters, symbol and line display through an
' embedded ctlPlottableSettings control, previews each edit on a live chart, and undoes the edits
' when the dialog is left without keeping them. ShowForm attaches the dialog to a chart plot and
' picture and shows it. The two Initialize overloads prepare it with mbParamSettingOnly set, so no
' chart work happens; the caller then uses ShowSettingsForm and, for the settings-string path,
' GetIndicatorInfo to read the result back. Every entry point clones the plottable into moCopy
' before editing, and the Closing handler restores from that snapshot. Change events set mbChanges
' and build up mbRecalcAll, which decides between a full chart recalculation and a plain refresh.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016

<ComClass("791B64DD-0265-4A1F-98CE-30122AF8717E", "E1FBD9C2-2E13-4921-A464-7993246AF390")>
Public Class frmPlottableSettings
    Inherits frmBase

    ''' <summary>
    ''' The control edits moPlottable in place, so every change is already applied to the object;
    ''' its three change events below drive the preview and the change tracking.
    ''' </summary>
    Private WithEvents ctlPlottableSettings As New OTUtility2016.ctlPlottableSettings
    ''' <summary>
    ''' Together with moPicture this is used only by RecalcPlot and is set only by ShowForm; on the
    ''' Initialize paths both stay Nothing, and mbParamSettingOnly stops RecalcPlot before it would
    ''' touch them.
    ''' </summary>
    Private moPlot As IOTSystemPlotEx
    Private moPicture As IOTPicture
    ''' <summary>
    ''' The live object being edited; after a full recalculation RecalcPlot replaces it with the
    ''' plot's new child.
    ''' </summary>
    Private moPlottable As CPlottableBase
    ''' <summary>
    ''' Snapshot taken before any edit, read by ReverseChanges; ShowForm disposes it once the dialog
    ''' has closed.
    ''' </summary>
    Private moCopy As CPlottableBase

    ''' <summary>
    ''' Set by the Cancel button so that Closing skips the save prompt and reverts straight away.
    ''' </summary>
    Private mbCancel As Boolean
    ''' <summary>
    ''' Set by each change event; only when it is set does closing without OK ask whether to save.
    ''' </summary>
    Private mbChanges As Boolean
    ''' <summary>
    ''' Sticky: once a plot-type or string parameter changes, every later recalculation in this
    ''' dialog is a full one.
    ''' </summary>
    Private mbRecalcAll As Boolean
    ''' <summary>
    ''' Filled when the settings string is read in Initialize and passed unchanged into the string
    ''' built by GetIndicatorInfo; the form never alters it.
    ''' </summary>
    Private mbLower As Boolean
    ''' <summary>
    ''' True on both Initialize paths, where no chart exists, so RecalcPlot returns at once.
    ''' </summary>
    Private mbParamSettingOnly As Boolean

    Protected Overrides Sub TranslateForm()
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
        cmdDefaultValues.Text = TL("Restore &Defaults")
        cmdSaveSettings.Text = TL("&Save Settings")

        If moPlottable IsNot Nothing Then
            ' The name is joined inside the TL call here, so the whole title is looked up as one
            ' string, while ShowForm translates only the prefix.
            Me.Text = TL("Settings for " & moPlottable.Name)
            If TypeOf moPlottable Is CIndicatorBase AndAlso CType(moPlottable, CIndicatorBase).HeatMap Then
                Me.Text = Me.Text & " Heatmap"
            End If
        Else
            Me.Text = TL("Settings for ")
        End If


        lblctlPlottableSettings.Text = TL("lblctlPlottableSettings")

    End Sub
    ''' <summary>
    ''' Builds an indicator from a stored settings string and lays out the dialog for it. Each early
    ''' exit leaves moPlottable Nothing and the form unprepared, with nothing reported to the
    ''' caller.
    ''' </summary>
    Public Sub Initialize(sSettings As String)
        Dim sError As String = String.Empty
        Dim bEnabled As Boolean
        Dim sUniqueID As String
        Dim sName As String
        Dim sSymbol As String
        Dim nNumParams As Integer
        Dim eParamTypes() As enuParamType
        Dim sParams() As String
        Dim fvals() As Single

        Try
            ' A False result means the string could not be read; mbLower is filled here as well.
            If Not CProfile.ReadIndicatorColumnSettings(sSettings, bEnabled, sUniqueID, sName, sSymbol, nNumParams, Nothing,
                eParamTypes, fvals, sParams, mbLower) Then
                Exit Sub
            End If

            If Not bEnabled Then Exit Sub

            Dim oIndi As CIndicatorBase
            ' The engine object for the unique ID is combined with the saved parameter count,
            ' types and values to make the indicator.
            oIndi = CProfile.CreateIndicatorObject(CVotingEngineLib.CreateIndicatorObject(sUniqueID), nNumParams, eParamTypes, fvals, sParams)

            If oIndi Is Nothing Then Exit Sub

            'Library sandboxing (prevents security bypass)
            If oIndi.LibraryID <> 0 Then
                ' An indicator from an unauthorized library is disposed at once, so it is never
                ' edited or shown.
                If Not goSecurity.AuthorizedSystem(oIndi.LibraryID) Then
                    oIndi.Dispose()
                    Exit Sub
                End If
            End If

            Dim oForm As frmPlottableSettings = New frmPlottableSettings

            ' Set before anything can raise a change event, since this path never assigns moPlot
            ' or moPicture.
            mbParamSettingOnly = True


            ' Sizes the control from the label placeholder first, because its height places the
            ' buttons below.
            ctlPlottableSettings.SetControlSize(lblctlPlottableSettings)

            moPlottable = oIndi
            ' The clone must be taken before the control starts editing moPlottable, or
            ' ReverseChanges would restore already-changed values.
            moCopy = CChartTemplate.ClonePlottable(moPlottable, sUniqueID)

            ctlPlottableSettings.Initialize(moPlottable, True, True, False, gcolAllIndicatorObjects)

            ' Buttons sit in one row 4 px under the control. Example: control top 8 and height 300
            ' put them at 312; with button height 23 and caption height 30 the form height is 312
            ' + 23 + 30 + 4 = 369.
            cmdOK.Top = ctlPlottableSettings.Top + ctlPlottableSettings.Height + 4
            cmdCancel.Top = cmdOK.Top
            cmdDefaultValues.Top = cmdOK.Top
            cmdSaveSettings.Top = cmdOK.Top

            Me.Height = cmdOK.Top + cmdOK.Height +
                GetCaptionHeight(FormBorderStyle) + 4

            ' Width is the control width plus both fixed frame borders plus 6 px of margin.
            Width = ctlPlottableSettings.Width + (2 * SystemInformation.FixedFrameBorderSize.Width) + 6

            Me.Left = 5
            ' Left edge 5 px in, centred vertically in the working area with integer division: top
            ' 0, height 1040 and form height 369 give (1040 - 369) \ 2 = 335.
            Me.Top = (SystemInformation.WorkingArea.Top +
                (SystemInformation.WorkingArea.Height - Height) \ 2)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same preparation as the settings-string overload, but for an object the caller already
    ''' holds; a Nothing plottable leaves the form unprepared.
    ''' </summary>
    Public Sub Initialize(oPlottable As CPlottableBase, sProgId As String)
        Dim sError As String = String.Empty

        Try
            If oPlottable Is Nothing Then Exit Sub

            mbParamSettingOnly = True

            ctlPlottableSettings.SetControlSize(lblctlPlottableSettings)

            moPlottable = oPlottable
            moCopy = CChartTemplate.ClonePlottable(moPlottable, sProgId)

            ' Both Initialize overloads pass this flag set; ShowForm passes different values.
            ctlPlottableSettings.Initialize(moPlottable, True, True, False, gcolAllIndicatorObjects)

            cmdOK.Top = ctlPlottableSettings.Top + ctlPlottableSettings.Height + 4
            cmdCancel.Top = cmdOK.Top
            cmdDefaultValues.Top = cmdOK.Top
            cmdSaveSettings.Top = cmdOK.Top

            Me.Height = cmdOK.Top + cmdOK.Height +
                GetCaptionHeight(FormBorderStyle) + 4

            Width = ctlPlottableSettings.Width + (2 * SystemInformation.FixedFrameBorderSize.Width) + 6

            Me.Left = 5
            Me.Top = (SystemInformation.WorkingArea.Top +
                (SystemInformation.WorkingArea.Height - Height) \ 2)

            'hide these button which otherwise mess the settings
            'this is needed bc we're using the ctlPlottableSettings for the Dynamics Target Settings

            If moPlottable.Name = "Dynamic Target" Then
                cmdDefaultValues.Visible = False
                cmdSaveSettings.Visible = False
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the prepared dialog modally and returns True only for an OK result; after a caught
    ''' exception it returns False.
    ''' </summary>
    Public Function ShowSettingsForm() As Boolean
        Dim sError As String = String.Empty
        Dim eDialogResult As DialogResult

        Try
            eDialogResult = Me.ShowDialog()
            ShowSettingsForm = (eDialogResult = System.Windows.Forms.DialogResult.OK)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    ''' <summary>
    ''' Does nothing and returns False unless the plot's child is a CPlottableBase; otherwise it
    ''' prepares, shows and cleans up in one call.
    ''' </summary>
    Public Function ShowForm(oPlot As IOTSystemPlotEx, oPicture As IOTPicture) As Boolean
        Dim sError As String = String.Empty
        Dim eDialogResult As DialogResult

        Try
            If TypeOf oPlot.GetChild Is CPlottableBase Then
                ctlPlottableSettings.SetControlSize(lblctlPlottableSettings)

                moPlot = oPlot
                moPicture = oPicture
                moPlottable = CType(oPlot.GetChild(), CPlottableBase)
                moCopy = CChartTemplate.ClonePlottable(moPlottable, oPlot.ProgID)

                Me.Text = TL("Settings for ") & CType(oPlot.GetChild(), CPlottableBase).Name
                If TypeOf moPlottable Is CIndicatorBase AndAlso CType(moPlottable, CIndicatorBase).HeatMap Then
                    Me.Text = Text & " Heatmap"
                End If

                ' Dynamic Target is the one plottable that gets False as the second argument.
                ctlPlottableSettings.Initialize(moPlottable, moPlottable.Name <> "Dynamic Target", True, True, gcolAllIndicatorObjects)


                'hide these button which otherwise mess the settings
                'this is needed bc we're using the ctlPlottableSettings for the Dynamics Target Settings
                If moPlottable.Name = "Dynamic Target" Then
                    cmdDefaultValues.Visible = False
                    cmdSaveSettings.Visible = False
                End If

                cmdOK.Top = ctlPlottableSettings.Top + ctlPlottableSettings.Height + 4
                cmdCancel.Top = cmdOK.Top
                cmdDefaultValues.Top = cmdOK.Top
                cmdSaveSettings.Top = cmdOK.Top

                Me.Height = cmdOK.Top + cmdOK.Height +
                    GetCaptionHeight(FormBorderStyle) + 4

                Width = ctlPlottableSettings.Width + (2 * SystemInformation.FixedFrameBorderSize.Width) + 6

                Me.Left = 5
                Me.Top = (SystemInformation.WorkingArea.Top +
                    (SystemInformation.WorkingArea.Height - Height) \ 2)

                ' While the dialog is open, each edit is previewed on the chart through
                ' RecalcPlot.
                eDialogResult = Me.ShowDialog()

                ' Safe to dispose here because the Closing handler, the only user of the snapshot,
                ' has already run.
                moCopy.Dispose()

                ShowForm = (eDialogResult = System.Windows.Forms.DialogResult.OK)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    ''' <summary>
    ''' Copies every parameter back from moCopy by its type, then every line's colour, style and
    ''' width, which relies on the copy having the same counts. A plot-type parameter forces a full
    ''' recalculation: with parameters Period (number) and Source (plot), mbRecalcAll becomes True
    ''' and the chart is rebuilt.
    ''' </summary>
    Private Sub ReverseChanges()
        Dim lCnt As Integer

        If moPlottable Is Nothing Then Exit Sub

        For lCnt = 0 To moPlottable.NumParameters - 1
            If moPlottable.ParameterType(lCnt) = enuParamType.enuParamTypePlot Then mbRecalcAll = True
            If moPlottable.ParameterType(lCnt) = enuParamType.enuParamTypeString Then
                moPlottable.ParameterValueString(lCnt) = moCopy.ParameterValueString(lCnt)
            Else
                moPlottable.ParameterValue(lCnt) = moCopy.ParameterValue(lCnt)
            End If
        Next

        For lCnt = 0 To moPlottable.NumLines - 1
            moPlottable.LineColor(lCnt) = moCopy.LineColor(lCnt)
            moPlottable.LineStyle(lCnt) = moCopy.LineStyle(lCnt)
            moPlottable.LineWidth(lCnt) = moCopy.LineWidth(lCnt)
        Next

        RecalcPlot(mbRecalcAll)

    End Sub

    ''' <summary>
    ''' A full recalculation rebuilds the plot's child object, so both moPlottable and the control
    ''' are pointed at the new child; a refresh keeps the same object.
    ''' </summary>
    Private Sub RecalcPlot(bRecalcAll As Boolean)
        If mbParamSettingOnly Then Exit Sub

        If bRecalcAll Then
            moPicture.RecalcChart(enuRecalcChart.enuRecalcChartAll, moPlot)
            moPlottable = CType(moPlot.GetChild(), CPlottableBase)
            ctlPlottableSettings.Plottable = moPlottable
        Else
            moPicture.RecalcChart(enuRecalcChart.enuRecalcChartRefresh, moPlot)
        End If
    End Sub

    ''' <summary>
    ''' Serialises the edited indicator into sSettings. String parameters fill sParamValueStrings
    ''' and all others fill fValues, leaving the other array's slot at its default. With zero
    ''' parameters the arrays are empty (0 To -1), which is valid.
    ''' </summary>
    Public Function GetIndicatorInfo(ByRef sSettings As String) As Boolean
        Dim bIsVbProject As Boolean
        Dim sError As String = String.Empty

        Try
            Dim sParamNames(0 To moPlottable.NumParameters - 1) As String
            Dim eParamTypes(0 To moPlottable.NumParameters - 1) As enuParamType
            Dim fValues(0 To moPlottable.NumParameters - 1) As Single
            Dim sParamValueStrings(0 To moPlottable.NumParameters - 1) As String
            Dim lCnt As Integer
            Dim sProjectPath As String

            For lCnt = 0 To moPlottable.NumParameters - 1
                sParamNames(lCnt) = moPlottable.ParameterName(lCnt)
                eParamTypes(lCnt) = moPlottable.ParameterType(lCnt)

                If (eParamTypes(lCnt) = enuParamType.enuParamTypeString) Then
                    sParamValueStrings(lCnt) = moPlottable.ParameterValueString(lCnt)
                Else
                    fValues(lCnt) = moPlottable.ParameterValue(lCnt)
                End If
            Next

            sProjectPath = GetProgIDFromName(moPlottable.Name, enuPlotType.enuPlotTypeIndicator, bIsVbProject)

            ' When the name does not resolve to a VB project the function returns False and
            ' sSettings is left untouched.
            If Not bIsVbProject Then
                GetIndicatorInfo = False
                Exit Function
            End If

            ' The settings are written as enabled, with an empty name argument.
            sSettings = CProfile.BuildIndicatorColumnSettings(True, sProjectPath, "", moPlottable.Symbol, moPlottable.NumParameters, sParamNames, eParamTypes, fValues, sParamValueStrings, mbLower)

            GetIndicatorInfo = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try
    End Function

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Dim sError As String = String.Empty

        Try
            mbCancel = True
            ' Closing without an OK result sends the Closing handler down its revert branch, and
            ' mbCancel skips the prompt there.
            Me.Close()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    Private Sub cmdDefaultValues_Click(sender As Object, e As EventArgs) Handles cmdDefaultValues.Click
        Dim sError As String = String.Empty

        Try
            ' The control resets the values, and the chart is then recalculated with the current
            ' full-or-refresh choice.
            ctlPlottableSettings.RestoreDefaultValues(Nothing)

            RecalcPlot(mbRecalcAll)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    Private Sub cmdSaveSettings_Click(sender As Object, e As EventArgs) Handles cmdSaveSettings.Click
        Dim sError As String = String.Empty

        Try
            ' Stores the current settings in the global ini under the plottable's short name; the
            ' dialog stays open.
            Call CPlottableUtil.SavePlottable(moPlottable, True, True, goGlobals.goIni, moPlottable.ShortName)

            RecalcPlot(mbRecalcAll)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    ''' <summary>
    ''' With OK, errors block the close. Otherwise, if there are changes and the Cancel button was
    ''' not used, the user is asked: Yes keeps the edits without reverting (errors still block the
    ''' close), Cancel keeps the dialog open, and No falls through to the revert. With no changes,
    ''' or after the Cancel button, the edits are reverted directly.
    ''' </summary>
    Private Sub frmPlottableSettings_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim sError As String = String.Empty
        Dim eResult As MsgBoxResult

        Try
            If Me.DialogResult = DialogResult.OK Then
                If ctlPlottableSettings.HasErrors() Then
                    MsgBox(TL("Current settings cannot be saved. Please fix the errors first."), MsgBoxStyle.Exclamation, "Invalid Settings for " & moPlottable.Name)
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                If (mbChanges And Not mbCancel) Then
                    mbCancel = False

                    eResult = MsgBox("Do you want to save the changes?", MsgBoxStyle.YesNoCancel, "Save Changes?")
                    If eResult = MsgBoxResult.Yes Then
                        If ctlPlottableSettings.HasErrors() Then
                            MsgBox(TL("Current settings cannot be saved. Please fix the errors first."), MsgBoxStyle.Exclamation, "Invalid Settings for " & moPlottable.Name)
                            e.Cancel = True
                        End If
                        Exit Sub
                    ElseIf eResult = MsgBoxResult.Cancel Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End If

                ' Reached after No, after the Cancel button, or when nothing changed.
                ReverseChanges()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    ''' <summary>
    ''' A negative nParam skips the type check but still recalculates. Example: a change to a string
    ''' parameter sets mbRecalcAll, so this and every later recalculation is a full one.
    ''' </summary>
    Private Sub ctlPlottableSettings_ParamChanged(nParam As Integer) Handles ctlPlottableSettings.ParamChanged
        Dim sError As String = String.Empty

        Try
            If nParam >= 0 Then
                mbRecalcAll = (mbRecalcAll Or (moPlottable.ParameterType(nParam) = enuParamType.enuParamTypePlot Or moPlottable.ParameterType(nParam) = enuParamType.enuParamTypeString))
            End If

            RecalcPlot(mbRecalcAll)

            mbChanges = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    Private Sub ctlPlottableSettings_SymbolChanged() Handles ctlPlottableSettings.SymbolChanged
        Dim sError As String = String.Empty

        Try
            ' Symbol changes never set mbRecalcAll themselves; they use whatever earlier parameter
            ' edits chose.
            RecalcPlot(mbRecalcAll)

            mbChanges = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    Private Sub ctlPlottableSettings_DisplaySettingsChanged() Handles ctlPlottableSettings.DisplaySettingsChanged
        Dim sError As String = String.Empty

        Try
            ' Display changes such as line colours follow the same rule and mark the dialog as
            ' changed.
            RecalcPlot(mbRecalcAll)

            mbChanges = True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub
End Class
