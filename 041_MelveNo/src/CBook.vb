Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports MelveNo.modMain
Imports DrasaDex
Imports OTUtility2016
Imports OTProcess2016
Imports OTToolbars2016


''' <summary>
''' Holds the chart pages in moPages, a 1-based array with slot 0 unused. mNumTabs is the page
''' count, and mnCurrentTab is the selected index, or -1 for none. The toolbar tab strip is kept in
''' step with both. ComClass exposes the class to COM under these fixed class and interface GUIDs.
''' </summary>
<ComClass("9F6EE3EC-4260-481F-A248-FC771E5E868D", "1ACF6C6E-8453-49D4-A9A9-9E2AD39C25A1")> Public Class CBook
    Private Const CURRENT_PAGE As Boolean = True
    Private Const ALL_PAGES As Boolean = False

    Private mnCurrentTab As Integer
    Private mNumTabs As Integer
    Private moPages() As CPage

    Public Sub New()
        MyBase.New()

        ' -1 means no tab is selected. The CurrentTab setter and CurrentPage both check for it.
        mnCurrentTab = -1

    End Sub

    Public Sub Terminate()
        Dim nIndex As Integer
        Dim sNativeInfo As String = String.Empty

        Try

            For nIndex = 1 To mNumTabs
                Call moPages(nIndex).CloseCharts()
                moPages(nIndex) = Nothing
            Next nIndex

            ' The field is set directly, bypassing the NumTabs setter, so the array keeps its old
            ' slots (now Nothing). The toolbar is cleared on the next line instead.
            mNumTabs = 0

            goToolBars.TB.ChartBookClear()
            ' The base Main tab, and Groups for group traders, are added again through the global
            ' goChartBook.
            Call goChartBook.NewTab("Main")

            If goGlobals.GroupTrader Then
                Call goChartBook.NewTab("Groups")
            End If

            goToolBars.TB.ChartBookCurrentTab = 1

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub
    '--------------------------------------------------------------------------------------------
    ' Function:     LoadBook
    ' Date:         6-3-05
    '
    ' Parameters:   bLoadCharts - Flag can be used to load the book without loading the charts.
    '                             (necessary for the technical indicators section).
    '               sSelectPage - Possibly restore the last tab selected.
    ' Returns:      None
    '
    ' Description:  Load the tabs, and their respective charts, from a persistent data source.
    '
    ' Notes:        Tab #1 is named Main.  Tab #2 is named Groups.  The user cannot delete
    '               either page.  They can relabel page #1, hide page #2 and rename it, 
    '               but they can never delete it.
    '--------------------------------------------------------------------------------------------
    Public Sub LoadBook(ByVal bLoadCharts As Boolean, ByVal sSelectPage As String)
        Dim nTab As Integer
        Dim nIndex As Integer
        Dim nCurrentTab As Integer
        Dim sNativeInfo As String = String.Empty

        Try

            ' Terminate closes the charts of every current page before the stored pages are
            ' loaded.
            Call Terminate()

            ' LoadFromTable returns False both when the Pages table is missing and when it has no
            ' rows.
            If LoadFromTable(bLoadCharts, sSelectPage) = False Then
                Call CreateDefaultBook()
            End If

            nCurrentTab = CurrentTab
            nIndex = TabIndex("Groups")

            ' And binds tighter than Or, so this reads (Groups exists And the user is not a group
            ' trader) Or (Groups sits at index 1). Index 1 belongs to Main, so a Groups page found
            ' there is removed as well.
            If nIndex > 0 And goGlobals.GroupTrader = False Or nIndex = 1 Then
                RemoveTabByIndex(nIndex)
                ' -1 marks Groups as absent, so the next block adds it again at the end for group
                ' traders.
                nIndex = -1
            End If

            If goGlobals.GroupTrader And nIndex < 0 Then
                Call NewTab("Groups")
                ' NewTab selects the tab it adds. This puts back the tab chosen by the load.
                CurrentTab = nCurrentTab
            End If

            Call RefreshTabs()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Used when nothing was loaded: builds one page captioned Main and selects it.
    ''' </summary>
    Private Sub CreateDefaultBook()
        Dim oPage As New CPage

        oPage.TabCaption = "Main"

        NumTabs = 1
        moPages(1) = oPage

        CurrentTab = 1

    End Sub
    ''' <summary>
    ''' Fills moPages from the Pages table of the profile database. Returns True only when at least
    ''' one row was read.
    ''' </summary>
    Private Function LoadFromTable(ByVal bLoadCharts As Boolean, ByVal sSelectPage As String) As Boolean
        Dim rs As dao.Recordset
        Dim nTab As Integer
        Dim sTabCaption As String

        If DAOTableExists(goGlobals.gdbProfile, "Pages") = False Then
            Exit Function
        End If

        rs = goGlobals.gdbProfile.OpenRecordset("pages", dao.RecordsetTypeEnum.dbOpenForwardOnly)

        If rs.EOF = False Then

            ' Each page goes into the slot named by its stored tab number, not by row order.
            ' NumTabs grows to the highest number seen, so a gap in the numbers leaves a Nothing
            ' slot. Rows with an empty caption are skipped.
            Do Until rs.EOF
                sTabCaption = rs.Fields("caption").Value
                nTab = rs.Fields("tab").Value

                If sTabCaption <> "" Then
                    Call Me.CreatePage(nTab, sTabCaption, bLoadCharts)
                End If

                Call rs.MoveNext()
            Loop

            Call rs.Close()

            ' SelectPage changes nothing when no tab has that caption.
            If sSelectPage = "" Then
                Me.CurrentTab = 1
            Else
                Call SelectPage(sSelectPage)
            End If

            LoadFromTable = True
        Else
            Call rs.Close()
            ' An empty Pages table counts the same as a missing one.
            LoadFromTable = False
        End If

    End Function

    '--------------------------------------------------------------------------------------------
    ' Function:     CreatePage
    ' Date:         6-3-05
    '
    ' Parameters:   sCaption - supplied by the string if it is created from the profile.  Blank
    '                          if it is new.
    ' Returns:      None
    '
    ' Description:  Add to the "book" another "page".
    '
    ' Notes:        Speed is not critical, as this process is a user initiated function
    '               Doing it with less variables and computations is not worth my while.
    '--------------------------------------------------------------------------------------------
    Private Sub CreatePage(ByVal nTab As Integer, ByVal sCaption As String, ByVal bLoadCharts As Boolean)
        Dim nIndex As Integer

        Dim oPage As New CPage

        oPage.TabCaption = sCaption

        ' Charts are initialized only when bLoadCharts is set, so the book can be built from
        ' captions alone.
        If bLoadCharts Then Call oPage.Initialize(nTab)

        ' NumTabs only grows here, so rows may arrive in any order.
        If nTab > NumTabs Then
            NumTabs = nTab
        End If

        moPages(nTab) = oPage

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Sub:   CurrentTab
    ' Date:         6-3-11
    '
    ' Parameters:   None
    ' Returns:      nIndex - Integer, the index of the tab that is current.
    '
    ' Description:  1st stage in obtaining the page that is current.
    '--------------------------------------------------------------------------------------------
    Public Property CurrentTab() As Integer
        Get
            Dim sNativeInfo As String = String.Empty

            Try

                CurrentTab = mnCurrentTab

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            ' Requests are ignored without a profile, with no tabs, or for an index outside
            ' 1..NumTabs, so -1 or 0 leave the selection as it is.
            If goProfile Is Nothing Then Exit Property

            If Me.NumTabs = 0 Then Exit Property
            If value <= 0 Or value > Me.NumTabs Then Exit Property

            ' The old page is hidden only when the stored index is valid. It is -1 before the
            ' first selection.
            If Me.CurrentTab > 0 And Me.CurrentTab <= Me.NumTabs Then
                moPages(CurrentTab).Hide()
            End If

            gmdiMain.RePaint()

            goToolBars.TB.ChartBookCurrentTab = value

            mnCurrentTab = value
            moPages(value).Show()

        End Set

    End Property
    '--------------------------------------------------------------------------------------------
    ' Property:     CurrentPage
    ' Date:         6-3-11
    '
    ' Parameters:   None
    ' Returns:      oPage - cPage object
    '
    ' Description:  2nd stage in obtaining the page that is current.  Condensing the code
    '               especially if the cPage object changes at a later date.
    '--------------------------------------------------------------------------------------------
    Public ReadOnly Property CurrentPage() As CPage
        Get
            Dim sNativeInfo As String = String.Empty

            Try

                ' Returns Nothing when no tab has been selected.
                If mnCurrentTab <= 0 Then Exit Property

                CurrentPage = moPages(mnCurrentTab)

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

    End Property
    Public ReadOnly Property Pages(ByVal nIndex As Integer) As CPage
        Get
            Dim sNativeInfo As String = String.Empty

            Try

                ' Returns Nothing for an index outside 1..NumTabs.
                If nIndex <= 0 Or nIndex > mNumTabs Then Exit Property

                Pages = moPages(nIndex)

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get

    End Property
    '--------------------------------------------------------------------------------------------
    ' Property:     NumTabs
    ' Date:         6-3-11
    '
    ' Parameters:   None
    ' Returns:      nNumTabs - Integer, The number of tabs created by the user.
    '
    ' Description:  Ask class for the number of tabs created.
    '--------------------------------------------------------------------------------------------
    Public Property NumTabs() As Integer
        Get
            Dim sNativeInfo As String = String.Empty

            Try

                NumTabs = mNumTabs

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            mNumTabs = value
            ' ReDim Preserve keeps the pages in slots 1..value, and shrinking discards the higher
            ' slots. Slot 0 is never used. Every count change made through this property also
            ' tells the toolbar the new count.
            ReDim Preserve moPages(value)
            goToolBars.TB.ChartBookSetNumTabs(value)
        End Set
    End Property
    '--------------------------------------------------------------------------------------------
    ' Subroutine:   NewTab
    ' Date:         6-3-11
    '
    ' Parameters:   sCaption - Label of the tab.  The user is asked for one if blank.
    ' Returns:      None
    '
    ' Description:  Add to the "book" another "page".
    '
    ' Notes:        Speed is not critical, as this process is a user initiated function
    '               Doing it with less variables and computations is not worth my while.
    '--------------------------------------------------------------------------------------------
    Public Sub NewTab(ByVal sCaption As String)
        Dim sNativeInfo As String = String.Empty

        Try

            If goProfile Is Nothing Then Exit Sub

            If sCaption = "" Then
                ' The default answer is the next tab number. An empty answer or Cancel adds
                ' nothing and re-selects the current tab.
                sCaption = InputBox("Enter a Label for this Tab ", "Label Tab", NumTabs + 1)
            End If

            If sCaption <> "" Then
                ' The count grows first, so the array has a slot for the new page.
                Me.NumTabs = NumTabs + 1

                Dim oPage As New CPage
                oPage.TabCaption = sCaption
                moPages(NumTabs) = oPage

                goToolBars.TB.ChartBookSetTab(NumTabs, sCaption)
                ' The toolbar keeps one extra tab captioned "New" after the last page. It must be
                ' moved whenever the count changes.
                goToolBars.TB.ChartBookSetTab(NumTabs + 1, "New")

                Me.CurrentTab = NumTabs
            Else
                If mnCurrentTab > 0 Then Me.CurrentTab = mnCurrentTab
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Public Sub NewTabNoQuestions()
        Dim oPage As CPage
        Dim sCaption As String
        Dim sNativeInfo As String = String.Empty

        Try

            oPage = New CPage

            ' Option Strict Off converts the number to text, so with 3 tabs the new tab is
            ' captioned "4". There is no profile check here: without a profile the tab is still
            ' added, but the setter leaves it unselected.
            sCaption = NumTabs + 1
            NumTabs = NumTabs + 1

            oPage.TabCaption = sCaption
            moPages(NumTabs) = oPage

            goToolBars.TB.ChartBookSetTab(NumTabs, sCaption)
            goToolBars.TB.ChartBookSetTab(NumTabs + 1, "New")

            CurrentTab = NumTabs

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Subroutine:   LabelTab
    ' Date:         10-16-07
    '
    ' Parameters:   None
    ' Returns:      None
    '
    ' Description:  Relabel the current "page".
    '
    ' Notes:        Speed is not critical, as this process is a user initiated function
    '               Doing it with less variables and computations is not worth my while.
    '--------------------------------------------------------------------------------------------
    Public Sub LabelTab()
        Dim sCaption As String
        Dim sNativeInfo As String = String.Empty

        Try

            ' The box is prefilled with the current caption, and an empty answer or Cancel keeps
            ' it. A tab must already be selected.
            sCaption = InputBox("Enter a Label for this Tab ", "Label Tab", moPages(CurrentTab).TabCaption)

            If sCaption <> "" Then
                moPages(CurrentTab).TabCaption = sCaption
                goToolBars.TB.ChartBookTabCaption = sCaption

            End If

            Call RefreshTabs()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Subroutine:   InsertTab
    ' Date:         6-3-05
    '
    ' Parameters:   sCaption - Label of the tab.  The user is asked for one if blank.
    ' Returns:      None
    '
    ' Description:  Insert another "page" into the "book" before the current one.
    '
    ' Notes:        Speed is not critical, as this process is a user initiated function
    '               Doing it with less variables and computations is not worth my while.
    '--------------------------------------------------------------------------------------------
    Public Sub InsertTab(ByVal sCaption As String)
        Dim oNewPage As CPage
        Dim nIndex As Integer
        Dim sNativeInfo As String = String.Empty

        Try

            oNewPage = New CPage

            If sCaption = "" Then
                sCaption = InputBox("Enter a Label for this Tab ", "Insert Tab", CurrentTab)
            End If

            If sCaption <> "" Then
                Me.NumTabs = NumTabs + 1
                oNewPage.TabCaption = sCaption

                ' Walk downward so each page is copied before its slot is overwritten. For
                ' example, with 4 tabs and tab 2 current, NumTabs becomes 5, slots 5<-4, 4<-3 and
                ' 3<-2 are copied, and then slot 2 gets the new page.
                For nIndex = NumTabs To CurrentTab + 1 Step -1
                    moPages(nIndex) = moPages(nIndex - 1)
                Next nIndex

                moPages(CurrentTab) = oNewPage
                ' This selects the slot that now holds the page that was current before the
                ' insert. After RefreshTabs, the step back below lands on the new page.
                Me.CurrentTab = CurrentTab + 1
            End If

            Call RefreshTabs()

            If sCaption <> "" Then Me.CurrentTab = CurrentTab - 1

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub
    '--------------------------------------------------------------------------------------------
    ' Subroutine:   RemoveTab
    ' Date:         6-3-05
    '
    ' Parameters:   None
    ' Returns:      None
    '
    ' Description:  Remove a page from the Chartbook.  Close all the charts in that tab, and
    '               free the cChart objects owned by that page.
    '
    ' Notes:        Speed is not critical, as this process is a user initiated function
    '               Doing it with less variables and computations is not worth my while.
    '--------------------------------------------------------------------------------------------
    Public Sub RemoveTab()
        Dim sNativeInfo As String = String.Empty

        Try

            ' At least one page must remain.
            If Me.NumTabs <= 1 Then
                MsgBox("Must have at least one active tab.")
                Exit Sub
            End If

            ' Only Yes removes the tab. No and Cancel both abort.
            If MsgBox("Remove Current Tab and Charts?", MsgBoxStyle.YesNoCancel, "Remove Tab") <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            RemoveTabByIndex(CurrentTab)
            Call RefreshTabs()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Private Sub RemoveTabByIndex(ByVal nTabIndex As Integer)
        Dim nTab As Integer

        If nTabIndex <= 0 Or nTabIndex > NumTabs Then Exit Sub

        ' The page's charts are closed before the page is dropped from the array.
        Call moPages(nTabIndex).CloseCharts()
        moPages(nTabIndex) = Nothing

        If nTabIndex < NumTabs Then
            ' Shift the later pages down one slot. For example, removing tab 2 of 5 copies 2<-3,
            ' 3<-4 and 4<-5. Shrinking NumTabs then drops the duplicate left in slot 5.
            For nTab = nTabIndex + 1 To NumTabs
                moPages(nTab - 1) = moPages(nTab)
            Next nTab
        End If

        Me.NumTabs = NumTabs - 1

        ' A current index that is still in range is kept, even though another page now sits there.
        ' RemoveTab follows with RefreshTabs, which shows that page.
        If CurrentTab > NumTabs Then
            Me.CurrentTab = NumTabs
        End If

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Function:     TabIndex
    ' Date:         6-3-05
    '
    ' Parameters:   Tab Caption
    ' Returns:      Int (Tab Index)
    '
    ' Description:  Loop through moPages() and return the index of the page that has the 
    '               caption equivalent to the argument passed.
    '
    ' Notes:        Speed is not critical, as this process is a user initiated function
    '               Doing it with less variables and computations is not worth my while.
    '--------------------------------------------------------------------------------------------
    Public Function TabIndex(ByVal sCaption As String) As Integer
        Dim nPageNum As Integer
        Dim sNativeInfo As String = String.Empty

        Try

            TabIndex = -1

            For nPageNum = 1 To NumTabs
                ' The compare is case-insensitive, and the first match wins when captions repeat.
                ' -1 means no page has that caption.
                If StrComp(moPages(nPageNum).TabCaption, sCaption, CompareMethod.Text) = 0 Then
                    TabIndex = nPageNum
                    Exit Function
                End If
            Next nPageNum

            Exit Function

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            Exit Function
        End Try

    End Function
    '--------------------------------------------------------------------------------------------
    ' Subroutine:   RefreshTabs
    ' Date:         6-3-05
    '
    ' Parameters:   None
    ' Returns:      None
    '
    ' Description:  Loop through moPages() and set the correct caption on all the tabs.
    '
    ' Notes:        Speed is not critical, as this sub is a user initiated function
    '--------------------------------------------------------------------------------------------
    Private Sub RefreshTabs()
        Dim nPage As Integer
        Dim nTab As Integer

        For nPage = 1 To NumTabs
            goToolBars.TB.ChartBookSetTab(nPage, moPages(nPage).TabCaption)
        Next

        goToolBars.TB.ChartBookSetTab(NumTabs + 1, "New")

        nTab = CurrentTab

        ' Clearing the field makes the setter skip hiding the old page and run the toolbar update
        ' and Show again for the same index. This is needed after inserts and removals, where a
        ' different page may now sit at the current index. When nTab is -1 the setter rejects it
        ' and no tab stays selected.
        mnCurrentTab = -1
        CurrentTab = nTab

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Subroutine:   PrintBook
    ' Date:         6-5-05
    '
    ' Parameters:   None
    ' Returns:      None
    '
    ' Description:  Prints the current page's charts or every page's (chosen in the chart print dialog).
    '
    ' Notes:        
    '--------------------------------------------------------------------------------------------
    Public Sub PrintBook()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim nTab As Integer = CurrentTab, nPage As Integer
            If nTab <= 0 Then Exit Sub
            Using frm As New frmChartPrint
                If Not frm.Edit(frmChartPrint.enuPrintMode.enuPMODE_CHARTBOOK, moPages(nTab).TabCaption, enuPeriodicity.enuPeriodDaily, 1, Now, Now) Then Exit Sub
            End Using
            Dim bAll As Boolean = Not goGlobals.goIni.LoadData(frmChartPrint.INI_SECT_CHART_PRINT, frmChartPrint.INI_ITEM_PRINTCB, False)
            Call FinishVoting()
            For nPage = If(bAll, 1, nTab) To If(bAll, NumTabs, nTab)
                CurrentTab = nPage
                moPages(nPage).PrintPage(nPage, NumTabs, Now)
            Next
            CurrentTab = nTab

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub
    Private Sub FinishVoting()

        ' Waiting happens only in projection mode. In any other mode this returns at once.
        If goProfile.ProfileMode = enuProfileMode.enuProjection Then

            goProcess.ProcessMajor = "Printing: Waiting for signals to be generated"

            Dim t1 As Date
            t1 = Now
            ' TimeSpan.Seconds is the seconds component, not the total. It matches elapsed time
            ' here because the loop ends at 15 seconds, before the component could wrap. The 50 ms
            ' sleep keeps the wait from spinning while events are pumped.
            While goOTProcessCallback.ProcessSymbolCmdCount() > 0 And (Now - t1).Seconds < 15
                ''Keep processing events so that progress bars can update
                goProcess.DoEvents(False)
                Threading.Thread.Sleep(50)
            End While

        End If

    End Sub

    Public Function IsGroupPageSelected() As Boolean
        Dim sNativeInfo As String = String.Empty

        Try

            If CurrentPage Is Nothing Then Exit Function

            ' The Groups page is recognized by its caption only, case-insensitively, so a renamed
            ' Groups page does not count.
            IsGroupPageSelected = StrComp(goChartBook.CurrentPage.TabCaption, "Groups", CompareMethod.Text) = 0

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          Reset
    ' Date:         June, 2010
    '
    ' Parameters):  None
    ' Returns:      None
    '
    ' Summary:      If the user chooses to reset the tabs, then dump the table and restore
    '               the 2 base tabs.  (Main and/or Groups)
    '--------------------------------------------------------------------------------------------
    Public Sub Reset()
        Dim sNativeInfo As String = String.Empty

        Try

            If MsgBox("Are You Sure?" & vbCrLf & vbCrLf & _
                       "This command will remove all tabs and all charts, to start fresh.", _
                       MsgBoxStyle.YesNoCancel, "Reset (Remove Tabs)") <> MsgBoxResult.Yes Then
                Exit Sub
            End If

            ' With an empty Pages table, LoadBook finds no rows and builds the default book: Main,
            ' plus Groups for group traders.
            Call CreatePagesTable()

            Call LoadBook(True, "")

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Subroutine:   SaveBook
    ' Date:         6-3-05
    '
    ' Parameters:   None
    ' Returns:      None
    '
    ' Description:  Save the tabs, and their respective charts, to the profile database.
    '
    ' Notes:        
    '--------------------------------------------------------------------------------------------
    Public Sub SaveBook()
        Dim oPage As CPage
        Dim nPage As Integer
        Dim nTab As Integer
        Dim nHighestTemplateNumber As Integer
        Dim sTempTableName As String
        Dim rs As dao.Recordset = Nothing
        Dim sNativeInfo As String = String.Empty

        Try

            If NumTabs <= 0 Then
                ' Never save a 0 tabbed book.
                Exit Sub
            End If

            ' Drop tables Charts and Pages.
            Call DAODeleteTable(goGlobals.gdbProfile, "Pages")
            Call DAODeleteTable(goGlobals.gdbProfile, "Charts")
            Call DAODeleteTable(goGlobals.gdbProfile, "ChartGraphs")

            ' The Pages table is rebuilt empty. The tab numbers written below run 1..NumTabs with
            ' no gaps, and LoadFromTable uses them as slot numbers.
            Call CreatePagesTable()

            rs = goGlobals.gdbProfile.OpenRecordset("Pages", dao.RecordsetTypeEnum.dbOpenDynaset)

            ' Hide the current page before saving.
            If CurrentTab > 0 And NumTabs > 0 Then
                Call moPages(CurrentTab).Hide()
            End If

            For nPage = 1 To NumTabs

                oPage = moPages(nPage)

                ' Each page saves its charts under the same 1-based number that is written to the
                ' tab field.
                Call oPage.Save(nPage, nHighestTemplateNumber)

                rs.AddNew()

                rs.Fields("tab").Value = nPage
                rs.Fields("caption").Value = oPage.TabCaption

                rs.Update(dao.UpdateCriteriaEnum.dbUpdateRegular, False)

            Next nPage

            ' Delete other custom template tables. (Not currently used)
            For nTab = nHighestTemplateNumber To nHighestTemplateNumber + 10
                ' Eleven consecutive numbers are checked, starting at nHighestTemplateNumber. For
                ' example, 3 checks CustomTemplate_3 through CustomTemplate_13.
                sTempTableName = "CustomTemplate_" & nTab
                If DAOTableExists(goGlobals.gdbProfile, sTempTableName) Then
                    goGlobals.gdbProfile.Execute("DROP TABLE " & sTempTableName)
                    ' Refresh so the TableDefs collection reflects the dropped table before the
                    ' next check.
                    goGlobals.gdbProfile.TableDefs.Refresh()
                End If
            Next nTab

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        Finally
            If rs IsNot Nothing Then rs.Close()
        End Try

    End Sub

    Private Sub CreatePagesTable()
        Dim tbl As dao.TableDef
        Dim fld As dao.Field
        Dim sSQL As String

        ' Any existing Pages table is dropped with its rows, so this call also empties the stored
        ' pages.
        If DAOTableExists(goGlobals.gdbProfile, "Pages") Then
            goGlobals.gdbProfile.TableDefs.Delete("Pages")
        End If

        tbl = goGlobals.gdbProfile.CreateTableDef("Pages")
        With tbl
            ' dbInteger is a 16-bit field, so tab numbers above 32767 cannot be stored.
            fld = .CreateField("tab", dao.DataTypeEnum.dbInteger)
            .Fields.Append(fld)

            fld = .CreateField("caption", dao.DataTypeEnum.dbText)
            .Fields.Append(fld)
        End With

        goGlobals.gdbProfile.TableDefs.Append(tbl)

        ' Refresh so the new table is visible to later lookups on this database.
        goGlobals.gdbProfile.TableDefs.Refresh()

    End Sub

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          ChartsVisible
    ' Date:         June 3rd, 2005
    ' Modified:     6/25/2011
    '
    ' Parameters:   bVisible - Boolean
    ' Returns:      boolean
    '
    ' Summary:      Show or hide the charts of the current tab.
    '--------------------------------------------------------------------------------------------
    Public Property ChartsVisible() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try

                ' The getter returns False when no valid tab is selected, and the setter then does
                ' nothing.
                If CurrentTab <= 0 Or mNumTabs = 0 Or CurrentTab > mNumTabs Then Exit Property

                ChartsVisible = moPages(CurrentTab).Visible

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

        Set(value As Boolean)

            If CurrentTab <= 0 Or mNumTabs = 0 Or CurrentTab > mNumTabs Then Exit Property

            If value = True Then
                moPages(CurrentTab).Show()
            Else
                moPages(CurrentTab).Hide()
            End If

        End Set

    End Property

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          Recalculate
    ' Date:         June 3rd, 2005
    ' Modified:     June 9th, 2011
    '
    ' Parameters:   bChartOptions, bPlotOptions - Boolean, which options to apply.
    ' Returns:      None
    '
    ' Summary:      Apply the chart and plot options to the open charts.
    '--------------------------------------------------------------------------------------------
    Public Sub Recalculate(ByVal bChartOptions As Boolean, ByVal bPlotOptions As Boolean)
        Dim sNativeInfo As String = String.Empty

        Try

            ' Show the percent done on the bottom statusbar.
            goProcess.ProcessMinorPercent = 0
            goProcess.ProcessMajor = "Recalculating Charts..."

            ' Chart options go to every open chart window, hidden ones included. Plot options go
            ' only through the focus list.
            For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms()
                If TypeOf oForm Is frmChart Then
                    Dim oFrmChart As frmChart = oForm

                    If bChartOptions Then
                        Call oFrmChart.mctlChart.ApplyChartOptions()
                    End If
                End If
            Next

            If bChartOptions Then
                Call goOTProcessCallback.frmFocusListApplyChartOptions()
            End If

            If bPlotOptions Then
                Call goOTProcessCallback.frmFocusListApplyPlotOptions()
            End If

            goProcess.ProcessMinorPercent = 0
            goProcess.ProcessMajor = ""

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          ReLoad
    ' Date:         June 3rd, 2005
    '
    ' Parameters:   bAllCharts - Boolean, reload all visible charts.
    '               sSpecificSymbol - String, otherwise the symbol of the chart to reload.
    ' Returns:      None
    '
    ' Summary:      Reload the visible charts, or the chart of one symbol.
    '--------------------------------------------------------------------------------------------
    Public Sub ReLoad(ByVal bAllCharts As Boolean, ByVal sSpecificSymbol As String)
        Dim sNativeInfo As String = String.Empty

        Try

            ' The Finally block sets ProcessIsDone back to True even when a reload fails.
            goProcess.ProcessIsDone = False

            For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms()
                If TypeOf oForm Is frmChart Then
                    Dim oFrmChart As frmChart = oForm

                    ' Only visible windows are reloaded, so charts on hidden pages keep their
                    ' data. In single-symbol mode the match uses a plain = compare, and only the
                    ' first visible match is reloaded.
                    If oFrmChart.Visible Then

                        If bAllCharts Then
                            goProcess.ProcessMinorPercent = 0
                            goProcess.ProcessMajor = "Recalculating " & oFrmChart.Symbol '<-- symbol on botom statusbar
                            oFrmChart.ReLoad()

                        ElseIf oFrmChart.Symbol = sSpecificSymbol Then
                            oFrmChart.ReLoad()

                            Exit For

                        End If

                    End If
                End If
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        Finally
            goProcess.ProcessIsDone = True
        End Try

    End Sub
    Public Sub RefreshSymbols(ByVal bAllCharts As Boolean, ByVal sSpecificSymbol As String)
        Dim sNativeInfo As String = String.Empty

        Try

            ' Unlike ReLoad, this also refreshes hidden windows. Windows without a SymbolObject
            ' are skipped.
            For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms()
                If TypeOf oForm Is frmChart Then
                    Dim oFrmChart As frmChart = oForm

                    'if its all charts then refresh all symbols 
                    If bAllCharts Then

                        If Not oFrmChart.SymbolObject Is Nothing Then
                            goProcess.ProcessMinorPercent = 0
                            goProcess.ProcessMajor = "Refreshing " & oFrmChart.Symbol '<-- symbol on botom statusbar
                            oFrmChart.SymbolObject.ReQuery()   ' requery from Sector Level
                        End If

                    ElseIf oFrmChart.Symbol = sSpecificSymbol Then

                        If Not oFrmChart.SymbolObject Is Nothing Then
                            goProcess.ProcessMinorPercent = 0
                            goProcess.ProcessMajor = "Refreshing " & oFrmChart.Symbol '<-- symbol on botom statusbar
                            oFrmChart.SymbolObject.ReQuery()   ' requery from Sector Level
                        End If

                        ' The loop stops at the first window with that symbol, even when that
                        ' window had no SymbolObject.
                        Exit For

                    End If
                End If
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          ViewChart
    ' Date:         June 3rd, 2005
    ' Modified:     6/25/2011
    '
    ' Parameters:   Symbol, Country, Exchange, SymbolType
    ' Returns:      None
    '
    ' Summary:      Bring into view an already created chart, or if not, create a new 
    '               one on the current tab.
    '--------------------------------------------------------------------------------------------
    Public Sub ViewChart(ByVal sSymbol As String, sCountry As String, _
                         sExchange As String, nType As enuSymbolType)
        Dim oFrmChart As frmChart
        Dim sNativeInfo As String = String.Empty

        Try

            If goProfile Is Nothing Then Exit Sub

            If moPages(mnCurrentTab) Is Nothing Then Exit Sub

            Call moPages(mnCurrentTab).UpdateChartInformation()

            Dim bChartFound As Boolean

            bChartFound = moPages(mnCurrentTab).ChartExist(sSymbol, sCountry, sExchange, nType)

            ' When the chart is not on the current page, tabs are searched from 1. The first tab
            ' holding the chart becomes current, which shows its page.
            If bChartFound = False Then

                Dim nTab As Integer
                For nTab = 1 To NumTabs

                    If moPages(nTab).ChartExist(sSymbol, sCountry, sExchange, nType) Then
                        CurrentTab = nTab
                        bChartFound = True
                        Exit For
                    End If

                Next nTab

            End If

            ' A window must also be visible and enabled to get focus. If none qualifies, a new
            ' window is opened even though a page lists the chart.
            If bChartFound Then

                For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms()
                    If TypeOf oForm Is frmChart Then
                        oFrmChart = oForm

                        ' Symbol, country and exchange match case-insensitively, and the type must
                        ' match exactly.
                        If StrComp(oFrmChart.Symbol, sSymbol, CompareMethod.Text) = 0 _
                                And StrComp(oFrmChart.Country, sCountry, CompareMethod.Text) = 0 _
                                And StrComp(oFrmChart.Exchange, sExchange, CompareMethod.Text) = 0 _
                                And oFrmChart.SymbolType = nType _
                                And oFrmChart.Visible And oFrmChart.Enabled Then
                            Call oFrmChart.Focus()
                            ' Leaving here skips the retile below, so only a newly opened window
                            ' triggers a retile.
                            Exit Sub
                        End If
                    End If
                Next

            End If

            ' Only sSymbol is passed on. sCountry, sExchange and nType serve the searches above
            ' only.
            oFrmChart = New frmChart
            oFrmChart.Chart.Template = goChartTemplateMgr.DefaultTemplateObj

            Call SetChartSymbol(oFrmChart, sSymbol)

            Call oFrmChart.Show()

            gmdiMain.Retile(False, False)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Sub:          SetChartSymbol
    '
    ' Parameters:   oFrmChart - chart form, sSymbol - symbol to show
    ' Returns:      None
    '
    ' Description:  Set the symbol of a chart form.  A locked chart shows the symbol of its
    '               sector, group or subgroup.
    '--------------------------------------------------------------------------------------------
    Friend Sub SetChartSymbol(ByVal oFrmChart As frmChart, ByVal sSymbol As String)
        Dim oSymbol As CSymbol
        Dim oChart As CChart

        oSymbol = New CSymbol

        ' Initialize chart lock symbol.
        Dim oSymbolInfo As TypeSymbolInfo
        Dim sGroupSymbol As String
        Dim tSectorInfo As TypeSymbolInfo
        Dim bUseSector As Boolean

        ' Lock charts are resolved only in batch-download mode. Otherwise the window always opens
        ' sSymbol itself.
        If goGlobals.BatchDownload Then
            oChart = oFrmChart.Chart
            If goGlobals.goLSNSData.GetSymbolInfo("", sSymbol, oSymbolInfo) Then
                ' And binds tighter than Or. The lock group is used only when the chart's lock
                ' type matches and the security has a non-empty name at that level (sector, group
                ' or subgroup).
                bUseSector = oChart.LockType = enuLockType.enuLockSymbolSector And oSymbolInfo.sSector <> "" Or _
                             oChart.LockType = enuLockType.enuLockSymbolGroup And oSymbolInfo.sGroup <> "" Or _
                             oChart.LockType = enuLockType.enuLockSymbolSubGroup And oSymbolInfo.sSubGroup <> ""
                ' Get the values of the lock chart.
                If bUseSector Then
                    ' The group symbol is the sector, group or subgroup name that matches the lock
                    ' type. bUseSector stays True only if that name is itself a known symbol.
                    sGroupSymbol = TIIf(oChart.LockType = enuLockType.enuLockSymbolSector, oSymbolInfo.sSector, TIIf(oChart.LockType = enuLockType.enuLockSymbolGroup, oSymbolInfo.sGroup, oSymbolInfo.sSubGroup))
                    bUseSector = goGlobals.goLSNSData.GetSymbolInfo("", sGroupSymbol, tSectorInfo)
                End If
            End If
        End If

        ' With a lock, the window loads the group symbol, but the pure info still describes the
        ' original security.
        If bUseSector Then
            ' All the lock chart is opened.
            oSymbol.SetSymbol(sGroupSymbol, "CBook.SetChartSymbol-Group")
            oFrmChart.mctlChart.SetPureSymbolInfo(sSymbol, oSymbolInfo.sCountry, oSymbolInfo.sExchange, oSymbolInfo.nSymbolType, _
                oSymbolInfo.sName, oSymbolInfo.sSector, oSymbolInfo.sGroup, oSymbolInfo.sSubGroup)
        Else
            ' A single chart is opened.
            oSymbol.SetSymbol(sSymbol, "CBook.SetChartSymbol-Symbol")
            ' Outside batch-download mode oSymbolInfo is never filled, so the sector, group and
            ' subgroup passed here are its default values.
            oFrmChart.mctlChart.SetPureSymbolInfo(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymType, oSymbol.Name(), _
                oSymbolInfo.sSector, oSymbolInfo.sGroup, oSymbolInfo.sSubGroup)
        End If
        ' Set the chart symbol
        oFrmChart.SymbolObject = oSymbol

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Function:     SynchronizeChart
    ' Date:         7/27/2010
    '
    ' Parameters:   cChartCopyFrom - Chart which contain symbol that will be duplicated into
    '                                other charts (passed by reference)
    ' Returns:      boolean
    '
    ' Description:  If the chart is enabled for syncronization then this function check if there
    '               is another visible chart enabled for synchronization with different symbol. 
    '               If such chart exists then it will set the value of passed parameter with
    '               reference to this chart and the return value will be True
    '--------------------------------------------------------------------------------------------
    Public Function SynchronizeChart(ByVal oChart As CChart, ByRef oChartCopyFrom As CChart) As Boolean
        Dim oFrmChart As frmChart
        Dim sNativeInfo As String = String.Empty

        Try

            ' A SynchronizationIndex of 0 means the chart takes part in no synchronization group.
            If (oChart.SynchronizationIndex <> 0) Then
                ' If the chart is enabled for syncronization then check if there is another
                ' visible chart enabled for synchronization with different symbol
                For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms()
                    If oForm.Visible And TypeOf oForm Is frmChart Then
                        oFrmChart = oForm
                        ' This returns the first match in Application.OpenForms order. Hidden
                        ' windows, the chart itself and charts already showing the same symbol are
                        ' skipped.
                        If ((oFrmChart.Chart.SynchronizationIndex = oChart.SynchronizationIndex) And (oFrmChart.Chart IsNot oChart) And (oFrmChart.Chart.SymbolInfo.sSymbol <> oChart.SymbolInfo.sSymbol)) Then
                            ' If another chart found then set reference to it and return TRUE
                            oChartCopyFrom = oFrmChart.Chart
                            Return True
                        End If
                    End If
                Next
            End If
            ' If the chart is disabled for syncronization or there is no other visible chart enabled 
            ' for synchronization with different symbol then Return FALSE and set parameter to Nothing
            oChartCopyFrom = Nothing
            Return False

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' On a caught error the function returns False and leaves oChartCopyFrom as the caller
            ' passed it.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function


    '--------------------------------------------------------------------------------------------
    ' Sub:          SynchronizeChartsTo
    ' Date:         7/27/2010
    '
    ' Parameters:   oChart - Chart which contain symbol that will be duplicated into
    '                        other charts 
    ' Returns:      None
    '
    ' Description:  Updates symbol in all chart windows with the same Synchronization Index as
    '               passed chart
    '--------------------------------------------------------------------------------------------
    Public Sub SynchronizeChartsTo(ByVal oChart As CChart)
        Dim nSynchronizeWithChartsIdx As Integer
        Dim oFrmChart As frmChart
        Dim oSymbol As CSymbol
        Dim sNativeInfo As String = String.Empty

        Try

            ' get the number of the syncronization between charts
            nSynchronizeWithChartsIdx = oChart.SynchronizationIndex
            If (nSynchronizeWithChartsIdx = 0) Then
                ' If the chart is disabled for syncronization then return
                Exit Sub
            End If
            ' Go through the each visible chart window and try to synchronize it with current chart
            For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms()
                If (oForm.Visible) And TypeOf oForm Is frmChart Then
                    oFrmChart = oForm
                    If ((oFrmChart.Chart.SynchronizationIndex = nSynchronizeWithChartsIdx) And (oFrmChart.Chart IsNot oChart)) Then

                        ' The lock symbol is copied to every chart in the group, including charts
                        ' that already show the same symbol.
                        oFrmChart.Chart.LockSymbol = oChart.LockSymbol

                        ' If this chart shows another symbol then synchronize
                        If (oFrmChart.Chart.SymbolInfo.sSymbol <> oChart.SymbolInfo.sSymbol) Then

                            ' An unlocked target that follows a locked source takes the source's
                            ' base security directly. This bypasses the lock lookup in
                            ' SetChartSymbol.
                            If oFrmChart.Chart.LockType = enuLockType.enuLockSymbolCurrent And oChart.LockType <> enuLockType.enuLockSymbolCurrent Then
                                ' If non-locked chart is synchronized to the locked one then set non-locked chart to base security.
                                oSymbol = New CSymbol
                                oSymbol.Initialize(oChart.SymbolInfoPureSymbol, "CBook.SynchronizeChartsTo")
                                oFrmChart.SymbolObject = oSymbol
                            Else
                                ' This passes the source's base symbol. In batch-download mode
                                ' SetChartSymbol may still resolve it to this chart's own lock
                                ' group.
                                Call SetChartSymbol(oFrmChart, oChart.SymbolInfoPureSymbol.sSymbol)
                            End If

                        Else
                            ' If the chart shows the same security then refresh it
                            oFrmChart.mctlChart.Refresh()
                        End If
                    End If
                End If
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub


    '--------------------------------------------------------------------------------------------
    ' Subroutine:    CloseCharts
    ' Date:         5/24/10
    '
    ' Parameters:   None
    ' Returns:      None
    '
    ' Description:  Close all the charts on the tab that is current.
    '--------------------------------------------------------------------------------------------
    Public Sub CloseCharts()
        Dim sNativeInfo As String = String.Empty

        Try

            ' Only the current page's charts are closed.
            If moPages(CurrentTab) Is Nothing = False Then
                Call moPages(CurrentTab).CloseCharts()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Subroutine:   CloseChartWindow
    ' Date:         5/24/10
    '
    ' Parameters:   Symbol, symbol type, exchange, etc.
    ' Returns:      None
    '
    ' Description:  Close a chart window, unload all the forms.
    '--------------------------------------------------------------------------------------------
    Public Sub CloseChartWindow(ByVal sSymbol As String, sCountry As String, _
                                sExchange As String, nType As enuSymbolType)
        Dim oFrmChart As frmChart
        Dim nTab As Integer
        Dim sNativeInfo As String = String.Empty

        Try

            For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms().Cast(Of System.Windows.Forms.Form)().ToList()
                If TypeOf oForm Is frmChart Then
                    oFrmChart = oForm

                    ' Every matching window is closed, not just the first.
                    If StrComp(oFrmChart.Symbol, sSymbol, CompareMethod.Text) = 0 _
                            And StrComp(oFrmChart.Country, sCountry, CompareMethod.Text) = 0 _
                            And StrComp(oFrmChart.Exchange, sExchange, CompareMethod.Text) = 0 _
                            And oFrmChart.SymbolType = nType Then
                        Call oFrmChart.Close()

                    End If

                End If
            Next

            ' Page entries are removed once, after the chart windows are visited, whether or not
            ' any chart window is open.
            For nTab = 1 To NumTabs
                moPages(nTab).RemoveChart(sSymbol, sCountry, sExchange, nType)
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub


    '--------------------------------------------------------------------------------------------
    '
    ' Function:     Key
    ' Date:         July 31, 2003
    '
    ' Parameters:   oChart           - Chart object
    ' Returns:      oChart.CollKey
    '               
    ' Remarks:      When adding a chart, charts must be given a key that orders them
    '               correctly in the charts collection.  Subsequently in reading a chart
    '               from the file they get sorted properly.
    '--------------------------------------------------------------------------------------------
    Public Function Key(ByVal oChart As CChart, ByVal sSymbol As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
        ' Static local: the counter persists across calls for this CBook instance and starts at 0
        ' in each run.
        Static gnKey As Long
        Dim sNativeInfo As String = String.Empty

        Try

            gnKey = gnKey + 1

            ' Seven-digit zero padding keeps string order equal to creation order. For example,
            ' the 42nd key starts with "0000042", and a compression of 5 is written "005". Past
            ' 9999999 the prefix widens and string order no longer follows creation order.
            Key = Format(gnKey, "0000000") & ValConcat("; ", sSymbol, sExchange, nPeriodicity, Format(nCompression, "000"))

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          SelectPage
    ' Date:         June 3rd, 2005
    '
    ' Parameters:   sPage - String, page caption.
    ' Returns:      None
    '
    ' Summary:      Select a page from the tab list.
    '
    ' Remember that if interface changes were done from CLS60 to CLS80, the same changes
    ' need to be done in OTProjection.
    '--------------------------------------------------------------------------------------------
    Public Sub SelectPage(ByVal sPage As String)
        Dim nTab As Integer
        Dim sNativeInfo As String = String.Empty

        Try

            nTab = TabIndex(sPage)

            ' A page that is already current is not shown again. An unknown caption (-1) fails the
            ' range check below and changes nothing.
            If CurrentTab = nTab Then Exit Sub

            If nTab >= 1 And nTab <= NumTabs Then
                CurrentTab = nTab
                Exit Sub
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    ' Function:     IsPageSelected
    ' Date:         11/15/13
    '
    ' Parameters:   Page to check for
    ' Returns:      Boolean - True if page is selected.
    '
    ' Description:  Check is a specified page is currently selected.  Used by the Groups
    '               and Grid features to determine if a page gets scanned upon initialization
    '               and when sorting.
    '--------------------------------------------------------------------------------------------
    Public Function IsPageSelected(sPage As String) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try

            ' Returns False when no tab is selected. The caption compare is case-insensitive.
            If CurrentPage Is Nothing Then Exit Function

            IsPageSelected = StrComp(Me.CurrentPage.TabCaption, sPage, CompareMethod.Text) = 0

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          ChartControlMinimize
    ' Date:         June 3rd, 2005
    ' Modified:     June 10th, 2011
    '
    ' Parameters:   oChart - cChart object, the chart that is minimized.
    ' Returns:      None
    '
    ' Summary:      No action is currently taken.
    '--------------------------------------------------------------------------------------------
    Public Sub ChartControlMinimize(ByVal oChart As CChart)
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          ChartControlRestore
    ' Date:         June 3rd, 2005
    ' Modified:     June 10th, 2011
    '
    ' Parameters:   oChart - cChart object, the chart that is restored.
    ' Returns:      None
    '
    ' Summary:      No action is currently taken.
    '--------------------------------------------------------------------------------------------
    Public Sub ChartControlRestore(ByVal oChart As CChart)
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub


    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          ChartControlMaximize
    ' Date:         June 3rd, 2005
    ' Modified:     June 10th, 2011
    '
    ' Parameters:   oChartMaximized - cChart object.
    ' Returns:      None
    '
    ' Summary:      No action is currently taken.
    '--------------------------------------------------------------------------------------------
    Public Sub ChartControlMaximize(ByVal oChartMaximized As CChart)
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          ChartControlClose
    ' Date:         June 3rd, 2005
    ' Modified:     June 10th, 2011
    '
    ' Parameters:   oChart - cChart object, the chart we are closing
    '               
    ' Returns:      None
    '
    ' Summary:      No action is currently taken.
    '--------------------------------------------------------------------------------------------
    Public Sub ChartControlClose(ByVal oChart As CChart)
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub


    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          ToggleGroup
    ' Date:         June 3rd, 2005
    ' Modified:     June 10th, 2011
    '
    ' Parameters:   oChart - cChart object
    ' Returns:      None
    '
    ' Summary:      No action is currently taken.
    '--------------------------------------------------------------------------------------------
    Public Sub ToggleGroup(ByVal oChart As CChart)
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    '--------------------------------------------------------------------------------------------
    '
    ' Sub:          DragDropStart
    ' Date:         June 3rd, 2005
    ' Modified:     June 10th, 2011
    '
    ' Parameters:   oChart - cChart object
    ' Returns:      None
    '
    ' Summary:      No action is currently taken.
    '
    '--------------------------------------------------------------------------------------------
    Public Sub DragDropStart(ByVal oChart As CChart)
        Dim sNativeInfo As String = String.Empty

        Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

End Class
