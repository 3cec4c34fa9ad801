Option Explicit On

Imports System.IO
Imports DrasaDex
Imports OTUtility2016

' The data library's state and routines that COmniScans calls: the database directory, the scan engines,
' the history cache and the lists of the symbol type in use.
Public Module modNSDataGlobals

    Public ReadOnly OMNISCAN_VERSION As New Version(1, 0, 0)
    Public goDBCD As CClientDatabaseDirectory
    Public goOneHistoryFile As COneHistoryFile
    Public goTechnicalScans As CTechnicalScans
    Public goFundamentalScans As CFundamentalScans
    Public gsCountry As String = "US"
    Public gnSymbolType As enuSymbolType = enuSymbolType.enuSymbolTypeStock
    Public gsProfileDatabase As String
    Public gbOmniScanInstalled As Boolean
    Public gbOmniScanEntitled As Boolean

    ' The paths, the database directory and the licence object, set once a process.
    Public Sub InitializeDataGlobals(ByVal bMaintenance As Boolean, ByVal bForce As Boolean)
        If String.IsNullOrEmpty(gsRootPath) Then gsRootPath = AppPath() & "\Database"
        If String.IsNullOrEmpty(gsPath) Then gsPath = AppPath()
        If String.IsNullOrEmpty(gsNirvanaINI) Then gsNirvanaINI = AppPath() & "\Database\Nirvana.ini"
        If goSecurity Is Nothing Then goSecurity = New CSecurity
        If goDBCD Is Nothing OrElse bForce Then goDBCD = New CClientDatabaseDirectory(gsRootPath)
        If Not goDBCD.IsDatabaseInstalled(gsCountry, gnSymbolType, False) Then CFileDatabase.Create(goDBCD.GetSymbolsDatabaseName(gsCountry, gnSymbolType))
    End Sub

    ' Opens the lists of the symbol type (gsRootPath\<Country>\_<Type>.osd) and the scan engines over its database.
    Public Function InitializeOmniScans(ByVal nSymbolType As enuSymbolType, ByVal bLists As Boolean, ByVal bScans As Boolean, ByVal bMaintenance As Boolean) As Boolean
        Dim oDB As CClientDatabase = goDBCD.GetSymbolsDatabase(gsCountry, nSymbolType)
        If oDB Is Nothing Then Return False
        Directory.CreateDirectory(gsRootPath & "\" & gsCountry)
        If bLists Then
            goSymbolListManager = New CSymbolListManager(gsRootPath & "\" & gsCountry & "\_" & SymbolTypeToList(nSymbolType) & ".osd")
            If goGroupsManager Is Nothing Then goGroupsManager = New CCustomGroupManager
            If goOmniVestManager Is Nothing Then goOmniVestManager = New COmniVestAccountsManager
        End If
        If bScans Then
            goFundamentalScans = New CFundamentalScans(oDB)
            goTechnicalScans = New CTechnicalScans
            goOneHistoryFile = New COneHistoryFile(gsRootPath & "\" & gsCountry & "\" & SymbolTypeToList(nSymbolType) & ".och")
            goOneHistoryFile.MaxNumBars = LoadIntFromIni(gsNirvanaINI, "OmniScan", "NumBarsCached", 500)
        End If
        Return True
    End Function

    Public Sub TerminateOmniScans()
        If goOneHistoryFile IsNot Nothing Then goOneHistoryFile.Unload()
        goSymbolListManager = Nothing
        goFundamentalScans = Nothing
        goTechnicalScans = Nothing
        goOneHistoryFile = Nothing
    End Sub

    Public Function GetOmniScanProductName() As String
        Return "OmniScan"
    End Function

    Public Function GlobalCountry() As String
        Return gsCountry
    End Function

    ' The name the lists and databases of a symbol type are filed under.
    Public Function SymbolTypeToList(ByVal nSymbolType As enuSymbolType) As String
        Select Case nSymbolType
            Case enuSymbolType.enuSymbolTypeStock : Return "Stocks"
            Case enuSymbolType.enuSymbolTypeGroup : Return "Groups"
            Case enuSymbolType.enuSymbolTypeIndex : Return "Indexes"
            Case enuSymbolType.enuSymbolTypeFund : Return "Funds"
            Case enuSymbolType.enuSymbolTypeFuture, enuSymbolType.enuSymbolTypeCommodity : Return "Futures"
            Case enuSymbolType.enuSymbolTypeForex, enuSymbolType.enuSymbolTypeForexBase : Return "Forex"
            Case Else : Return nSymbolType.ToString.Replace("enuSymbolType", "")
        End Select
    End Function

    ' Moves a file, trying again while it is held by another process.
    Public Sub RenameFile(ByVal sFrom As String, ByVal sTo As String, ByVal nTries As Integer)
        For n As Integer = 1 To nTries
            Try
                File.Move(sFrom, sTo)
                Exit Sub
            Catch ex As IOException When n < nTries
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub ForceGC()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Public Sub TraceTiming(ByVal nStartTick As Long, ByVal sText As String)
        Log("{0}{1} ms", sText, CLng((Date.Now.Ticks - nStartTick) / TimeSpan.TicksPerMillisecond))
    End Sub

    ' An integer of a plain .ini file; nDefault when the item is absent or empty.
    Public Function LoadIntFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal nDefault As Integer) As Integer
        Dim nValue As Integer
        Return If(Integer.TryParse(CIni.LoadStringFromIni(sPath, sSection, sItem, ""), nValue), nValue, nDefault)
    End Function

    Public Sub SaveStringToIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sValue As String)
        CIni.SaveStringToIni(sPath, sSection, sItem, If(sValue, ""))
    End Sub

    ' The status window is kept over the program's window: owned by it (Control.FromHandle) when it is one of ours.
    Public Sub SetParent(ByVal hWnd As IntPtr, ByVal hWndParent As IntPtr)
        Dim oForm As Form = TryCast(Control.FromHandle(hWnd), Form)
        Dim oParent As Form = TryCast(Control.FromHandle(hWndParent), Form)
        If oForm IsNot Nothing AndAlso oParent IsNot Nothing AndAlso oForm IsNot oParent Then oForm.Owner = oParent
    End Sub

    Public Sub CenterWindow(ByVal hWnd As IntPtr, ByVal hWndParent As IntPtr, ByVal bOnScreen As Boolean)
        Dim oForm As Form = TryCast(Control.FromHandle(hWnd), Form)
        If oForm Is Nothing Then Exit Sub
        Dim oParent As Control = Control.FromHandle(hWndParent)
        Dim rc As Rectangle = If(oParent Is Nothing, Screen.FromControl(oForm).WorkingArea, oParent.RectangleToScreen(oParent.ClientRectangle))
        oForm.StartPosition = FormStartPosition.Manual
        oForm.Location = New Point(rc.Left + (rc.Width - oForm.Width) \ 2, rc.Top + (rc.Height - oForm.Height) \ 2)
    End Sub

    ' Puts the window at the left of the data feed's window when that one is open.
    Public Sub MoveToLeftOfFL(ByVal hWndFL As IntPtr, ByVal hWnd As IntPtr)
        Dim oForm As Form = TryCast(Control.FromHandle(hWnd), Form)
        Dim oFL As Control = Control.FromHandle(hWndFL)
        If oForm Is Nothing OrElse oFL Is Nothing OrElse Not oFL.Visible Then Exit Sub
        Dim rc As Rectangle = oFL.RectangleToScreen(oFL.ClientRectangle)
        oForm.Location = New Point(Math.Max(0, rc.Left - oForm.Width), rc.Top)
    End Sub

End Module
