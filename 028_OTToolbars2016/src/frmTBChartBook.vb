' Shows a chart book as a row of tabs on a toolbar, using a horizontal and a vertical tab strip
' that the public members fill with the same pages and captions. ResizeTB shows only the strip
' that matches the toolbar orientation; for the vertical strip it also grows the strip and shrinks
' its font so the captions fit. Callers drive the strips through SetNumTabs, SetTab, TabCaption,
' CurrentTab and Clear. These raise mbUser while they change the selection, so the shared
' SelectedIndexChanged handler ignores those changes and forwards only other selections, and the
' menu commands, to goToolbarExecute.
Option Strict Off
Option Explicit On 

Imports DrasaDex

''' <summary>
''' Tab numbers used by this class are 1-based, while the strips' SelectedIndex values are 0-based.
''' </summary>
Friend Class frmTBChartBook
    Inherits frmTBBase

    ''' <summary>
    ''' Shared, so every instance reports the same name through TBName.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Chart Book"

    ' Variables
    '----------------------------------------------------------
    Dim mbUser As Boolean

#Region "TBBase Inherited Properties"
    Public Overrides ReadOnly Property TBName() As String
        Get
            TBName = TOOLBARNAME
        End Get
    End Property

    ''' <summary>
    ''' Registers a position for each of the four combinations of icon size and orientation, with
    ''' horizontal ones on tabHorizontal and vertical ones on tabVertical. It then allows the
    ''' toolbar in real, remote and game mode and limits its width to between 2 and 100 px.
    ''' </summary>
    Public Overrides Sub InitTBControls()
        moToolbar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, tabHorizontal, 0, 0, 20, 2)
        moToolbar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, tabHorizontal, 0, 0, 20, 2)
        moToolbar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, tabVertical, 0, 0, 2, 20)
        moToolbar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, tabVertical, 0, 0, 2, 20)

        moToolbar.Allow(enuMode.REAL_MODE, "RTB")
        moToolbar.Allow(enuMode.REMOTE_MODE, "RTB")
        moToolbar.Allow(enuMode.GAME_MODE, "RTB")
        moToolbar.MaxWidth = 100 'px

        moToolbar.MinWidth = 2 'px
    End Sub


    ''' <summary>
    ''' Both strips take the same enabled state, so after a later orientation change the newly shown
    ''' strip already matches.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        tabHorizontal.Enabled = bEnabled
        tabVertical.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Lays out the strip for the current orientation inside the form's borders; a floating toolbar
    ''' changes nothing here.
    ''' </summary>
    Public Overrides Sub ResizeTB()
        Dim TopOffset As Integer
        Dim MinHeight As Integer
        Dim nTabIndex As Integer
        Dim nWidth As Integer
        Dim Tb As Integer
        Dim szTabText As String

        szTabText = ""
        TopOffset = 3
        ' Tb is the side border width for the current toolbar style and is used as the inset from
        ' the form edge.
        Tb = Get_TB_BORDER_SIDE(goToolbars.Style) 'pxl

        Select Case moToolbar.Orientation
            Case enuTB_Orientation.TB_HORIZ
                tabHorizontal.Location = New System.Drawing.Point(Tb, TopOffset)
                ' The strip fills the form minus Tb on the left and right and 3 px above and
                ' below.
                tabHorizontal.Size = New System.Drawing.Size(Me.Width - (Tb * 2), Me.Height - (TopOffset * 2))
                tabVertical.Visible = False
                tabHorizontal.Visible = True

            Case enuTB_Orientation.TB_VERT
                tabVertical.Location = New System.Drawing.Point(TopOffset, Tb)
                ' Starts from the height available between the borders and grows it only when the
                ' captions need more.
                MinHeight = Me.Height - (Tb * 2)

                ' Rotated tabs stack their captions down the strip, so the width of all captions
                ' joined with spaces stands for the length they need. Each tab then adds 16 px
                ' plus twice the vertical padding; for example, three tabs with Padding.Y of 3 add
                ' 3 × 22 = 66 px.
                For nTabIndex = 0 To tabVertical.TabPages.Count - 1
                    szTabText = szTabText & tabVertical.TabPages(nTabIndex).Text & " "
                Next
                Dim g As Graphics = tabVertical.CreateGraphics()
                nWidth = g.MeasureString(szTabText, tabVertical.Font).Width
                g.Dispose()
                nWidth = nWidth + (2 * tabVertical.Padding.Y + 16) * tabVertical.TabPages.Count
                If nWidth > MinHeight Then
                    MinHeight = nWidth
                End If

                ' The classic style leaves the 3 px offset on both sides, other styles only on the
                ' left.
                If goToolbars.Style <> enuToolbarStyle.enuClassic Then
                    tabVertical.Size = New System.Drawing.Size(Me.Width - TopOffset, MinHeight)
                Else
                    tabVertical.Size = New System.Drawing.Size(Me.Width - (TopOffset * 2), MinHeight)
                End If
                ' The font is shrunk after the strip is sized, so the measurement above used the
                ' font left by the previous call.
                AdjustFontSize()
                tabHorizontal.Visible = False
                tabVertical.Visible = True


            Case enuTB_Orientation.TB_FLOAT


        End Select
    End Sub
    ''' <summary>
    ''' Shrinks the vertical strip's font in 0.25 pt steps until the joined captions, plus 2 px per
    ''' tab, fit within the toolbar height or the size drops below 7.
    ''' </summary>
    Private Function AdjustFontSize() As Boolean

        ' Stays True across calls after the first shrink and marks that the strip's current font
        ' was created here and may be disposed.
        Static stbDefaultFontSet As Boolean = False

        Dim nTabIndex As Integer
        Dim nTabHeight As Integer
        Dim TopOffset As Integer
        Dim Tb As Integer
        Dim oDefFont As System.Drawing.Font
        Dim szTabText As String

        szTabText = ""
        TopOffset = 3
        Tb = Get_TB_BORDER_SIDE(goToolbars.Style) 'pxl

        'If default font has not been set to toolbar's specified size, we need to change it
        If stbDefaultFontSet AndAlso (tabVertical.Font.Size <> 9.75) Then
            ' Once a shrunk font is in place, each call restarts from 9.75 pt so captions can grow
            ' back when the toolbar gets taller; the old font is disposed because this method
            ' created it.
            oDefFont = New System.Drawing.Font(tabVertical.Font.FontFamily.Name, CSng(9.75), tabVertical.Font.Style, tabVertical.Font.Unit, _
               tabVertical.Font.GdiCharSet, tabVertical.Font.GdiVerticalFont)
            tabVertical.Font.Dispose()
            tabVertical.Font = oDefFont
        End If

        ' Restores horizontal padding to 6; it is cut to 2 only when the font has to shrink.
        tabVertical.Padding = New System.Drawing.Point(6, tabVertical.Padding.Y)

        For nTabIndex = 0 To tabVertical.TabPages.Count - 1
            szTabText = szTabText & tabVertical.TabPages(nTabIndex).Text & " "
        Next

        'Adjust font size if necessary for the size required
        Do
            ' A failed measurement ends the loop and leaves the current font in place.
            Dim g As Graphics = tabVertical.CreateGraphics()
            Try
                nTabHeight = g.MeasureString(szTabText, tabVertical.Font).Width 'b/c it is landscape
            Catch
                g.Dispose()
                AdjustFontSize = False
                Exit Do
            End Try
            g.Dispose()

            ' Each tab adds 2 px to the required length.
            nTabHeight = nTabHeight + (2 * tabVertical.TabPages.Count)

            If nTabHeight > moToolbar.Height Then
                ' From 9.75 pt it takes 11 steps to reach 7.0, which still loops, so the smallest
                ' size reached is 6.75 after 12 steps.
                oDefFont = New System.Drawing.Font(tabVertical.Font.FontFamily.Name, tabVertical.Font.Size - 0.25F, tabVertical.Font.Style, tabVertical.Font.Unit, _
                tabVertical.Font.GdiCharSet, tabVertical.Font.GdiVerticalFont)

                ' The designer's font is not disposed on the first shrink; only fonts created here
                ' are.
                If stbDefaultFontSet Then
                    tabVertical.Font.Dispose()
                End If

                tabVertical.Font = oDefFont

                stbDefaultFontSet = True
                tabVertical.Padding = New System.Drawing.Point(2, tabVertical.Padding.Y)
            End If
        Loop Until nTabHeight <= moToolbar.Height OrElse tabVertical.Font.Size < 7
    End Function

    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub
   
    ''' <summary>
    ''' Mode changes leave the tab strips as they are.
    ''' </summary>
    Public Overrides Sub ModeChange(ByVal nMode As enuMode)
    End Sub

    ''' <summary>
    ''' Only the strips' Tag is translated, while tab captions come from SetTab and TabCaption. The
    ''' &amp; in each menu caption marks its access key.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        tabHorizontal.Tag = modLocalize.TL("Chartbook")
        tabVertical.Tag = modLocalize.TL("Chartbook")

        mnuLabelTab.Text = TL("&Rename Tab")
        mnuAddTab.Text = TL("&Add Tab")
        mnuInsertTab.Text = TL("&Insert Tab")
        mnuRemoveTab.Text = TL("&Remove Tab")
        mnuPrintChartbook.Text = TL("&Print Chartbook")
        mnuReset.Text = TL("&Reset")
    End Sub

#End Region

    ''' <summary>
    ''' Reads the selection of the visible strip, so the value is 1-based and 0 when nothing is
    ''' selected.
    ''' </summary>
    Public Property CurrentTab() As Integer
        Get
            If tabHorizontal.Visible Then
                CurrentTab = tabHorizontal.SelectedIndex + 1
            Else
                CurrentTab = tabVertical.SelectedIndex + 1
            End If
        End Get

        Set(ByVal nValue As Integer)
            ' Clamps to 1..TabCount; for example, 5 with three tabs selects the third, and with no
            ' tabs the value ends at 0 and the index at -1.
            If nValue < 1 Then
                nValue = 1
            End If
            If nValue > tabHorizontal.TabCount Then
                nValue = tabHorizontal.TabCount
            End If
            ' mbUser stays raised until both strips are updated, even if a setter throws, so the
            ' handler ignores these changes.
            mbUser = True
            Try
                tabHorizontal.SelectedIndex = nValue - 1
                tabVertical.SelectedIndex = nValue - 1
            Finally
                mbUser = False
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Trims or extends both strips at the end to nNumTabs pages, giving new pages blank captions,
    ''' then selects the last page. For example, 5 pages with nNumTabs of 3 removes pages 5 and 4
    ''' and selects page 3.
    ''' </summary>
    Public Sub SetNumTabs(ByVal nNumTabs As Integer)
        Dim oTab As System.Windows.Forms.TabPage
        mbUser = True
        Try
            Do While tabHorizontal.TabPages.Count > nNumTabs
                tabHorizontal.TabPages.Remove(tabHorizontal.TabPages(tabHorizontal.TabPages.Count - 1))
                tabVertical.TabPages.Remove(tabVertical.TabPages(tabVertical.TabPages.Count - 1))
            Loop
        Finally
            mbUser = False
        End Try

        ' The first page added to an empty strip becomes selected, which is not a user's click.
        mbUser = True
        While tabHorizontal.TabPages.Count < nNumTabs
            oTab = New System.Windows.Forms.TabPage
            oTab.Text = ""
            tabHorizontal.TabPages.Add(oTab)
            oTab = New System.Windows.Forms.TabPage
            oTab.Text = ""
            tabVertical.TabPages.Add(oTab)
        End While
        mbUser = False
        ' CurrentTab raises mbUser itself, so selecting the last page here is not forwarded to
        ' goToolbarExecute.
        CurrentTab = nNumTabs

        ' A vertical strip's length depends on the tab count, so it is laid out again.
        If moToolbar.Orientation = enuTB_Orientation.TB_VERT Then
            ResizeTB()
        End If
    End Sub
    ''' <summary>
    ''' Selects page nTab, first growing both strips when nTab is past the end, then captions the
    ''' selected page in both strips. A number below 1 is clamped by CurrentTab, so the caption then
    ''' lands on the first page.
    ''' </summary>
    Public Sub SetTab(ByVal nTab As Integer, ByVal sCaption As String)
        If nTab > tabHorizontal.TabPages.Count Then
            SetNumTabs(nTab)
        Else
            CurrentTab = nTab
        End If
        tabHorizontal.TabPages(tabHorizontal.SelectedIndex).Text = sCaption
        tabVertical.TabPages(tabVertical.SelectedIndex).Text = sCaption

        ' Captions change the vertical strip's required length, so it is laid out again; a
        ' horizontal strip is not resized.
        If moToolbar.Orientation = enuTB_Orientation.TB_VERT Then
            ResizeTB()
        End If
    End Sub
    ''' <summary>
    ''' Reads from the horizontal strip even when the vertical one is shown; writes go to the
    ''' selected page of each strip.
    ''' </summary>
    Public Property TabCaption() As String
        Get
            TabCaption = tabHorizontal.TabPages(tabHorizontal.SelectedIndex).Text
        End Get
        Set(ByVal Value As String)
            tabHorizontal.TabPages(tabHorizontal.SelectedIndex).Text = Value
            tabVertical.TabPages(tabVertical.SelectedIndex).Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Empties both strips under mbUser so the resulting selection changes are not reported; no
    ''' re-layout follows.
    ''' </summary>
    Public Sub Clear()
        mbUser = True
        Try
            tabHorizontal.TabPages.Clear()
            tabVertical.TabPages.Clear()
        Finally
            mbUser = False
        End Try
    End Sub

#Region "Event Handlers"
    ''' <summary>
    ''' Shared by both strips, and ignores changes made while mbUser is raised. A selection of the
    ''' last tab asks goToolbarExecute for a new tab instead of switching to it, while any other tab
    ''' is reported by its 1-based number.
    ''' </summary>
    Private Sub tabSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabHorizontal.SelectedIndexChanged, tabVertical.SelectedIndexChanged
        Static mbInTabSelectedChanged As Boolean
        Dim szAltStackTrace As String = String.Empty

        Try
            If mbInTabSelectedChanged Or mbUser Then
                Return
            End If
            Try
                mbInTabSelectedChanged = True
            Finally
                mbInTabSelectedChanged = False
            End Try
            If CurrentTab = tabHorizontal.TabCount Then
                goToolbarExecute.ChartBookNewTab("")
                Return
            End If
            goToolbarExecute.ChartbookCurrentTab(CurrentTab)
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, szAltStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & szAltStackTrace, True)
        End Try
    End Sub
    ''' <summary>
    ''' Makes the same request as selecting the last tab, but from the menu.
    ''' </summary>
    Private Sub mnuAddTab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAddTab.Click
        Dim szAltStackTrace As String = String.Empty

        Try
            modMain.goToolbarExecute.ChartBookNewTab("")
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, szAltStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & szAltStackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' Like the other menu handlers, forwards its command without a tab number from this form and
    ''' logs exceptions through the same filter.
    ''' </summary>
    Private Sub mnuInsertTab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuInsertTab.Click
        Dim szAltStackTrace As String = String.Empty

        Try
            goToolbarExecute.ChartBookInsertTab()
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, szAltStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & szAltStackTrace, True)
        End Try
    End Sub

    Private Sub mnuLabelTab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLabelTab.Click
        Dim szAltStackTrace As String = String.Empty

        Try
            goToolbarExecute.ChartBookLabelTab()
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, szAltStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & szAltStackTrace, True)
        End Try
    End Sub

    Private Sub mnuPrintChartbook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPrintChartbook.Click
        Dim szAltStackTrace As String = String.Empty

        Try
            goToolbarExecute.ChartBookPrint()
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, szAltStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & szAltStackTrace, True)
        End Try
    End Sub

    Private Sub mnuRemoveTab_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRemoveTab.Click
        Dim szAltStackTrace As String = String.Empty

        Try
            goToolbarExecute.ChartBookRemoveTab()
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, szAltStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & szAltStackTrace, True)
        End Try
    End Sub

    ''' <summary>
    ''' The handler itself leaves the strips untouched, and only goToolbarExecute acts on the reset.
    ''' </summary>
    Private Sub mnuReset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuReset.Click
        Dim szAltStackTrace As String = String.Empty

        Try
            goToolbarExecute.ChartBookReset()
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, szAltStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & szAltStackTrace, True)
        End Try
    End Sub

#End Region

End Class
