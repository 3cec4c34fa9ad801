Option Explicit On

Imports DrasaDex

' The piece of CProfile that holds its state: the fields, the profile's settings table (table INI
' of the profile database AppPath\PROFILES\<name>.otp) and Initialize, which reads them.
Partial Public Class CProfile

    ''' <summary>
    ''' ValidateProfileName rejects any name longer than this, with a message that quotes the
    ''' number.
    ''' </summary>
    Friend Const MAX_PROFILE_LEN As Integer = 50
    Private Const PROFILE_SECT_DESC As String = "Description"
    Private Const PROFILE_GLOBAL As String = "Global"
    Private Const INI_SECT_TASK_LIST As String = "Task List"
    Private Const INI_TABLE As String = "INI"

    Private msProfileName As String
    Private msProfileShortName As String
    Private msProfileDatabase As String
    Private msProfileList As String = ""
    ''' <summary>
    ''' Initialize sets this to "Stock", "Future" or "Fund". The indicator-column queries use it as
    ''' a column prefix, so "Future" selects [FutureFL] and [FutureFLEasy].
    ''' </summary>
    Private msSymbolType As String
    Private mnSymbolType As enuSymbolType
    Private mnProfileType As enuProfileType
    Private mnProfileMode As enuProfileMode
    ''' <summary>
    ''' Picks the database those queries read: the configuration database when True, the profile
    ''' database otherwise.
    ''' </summary>
    Private mbGlobalScope As Boolean
    Private mbProcessDSS As Boolean
    Private mbFLUsesDSSView As Boolean
    ''' <summary>
    ''' Set only at the end of Initialize, so a read that throws leaves it False and the next call
    ''' reads everything again.
    ''' </summary>
    Private mbInitialized As Boolean
    Private moIni As CIni
    Private moDSSSettings As New CProfileDSSSettings
    Private mcolUpdateQueries As New Dictionary(Of String, dao.QueryDef)
    ''' <summary>
    ''' Keyed by list name and filled only by LoadDynamicScanSymbols. An entry stays for the life of
    ''' this profile object and is refreshed in place.
    ''' </summary>
    Private mcolDynamicScanSymbols As New Dictionary(Of String, CDynamicScanSymbols)
    Private mdChangedData As Date
    Private mdChangedSignals As Date
    Private mdChangedBackTest As Date

    ' Reads the profile's settings once; bReload reads them again.
    Private Sub Initialize(Optional ByVal bReload As Boolean = False)
        ' Without bReload, later changes to the INI table are not seen by the cached fields.
        If mbInitialized AndAlso Not bReload Then Exit Sub
        ' Created only once, with the database path current at that moment. Create and Initialize
        ' share the same instance.
        If moIni Is Nothing Then moIni = New CIni(msProfileDatabase, INI_TABLE)
        mnProfileType = moIni.LoadData(PROFILE_SECT_DESC, "Type", enuProfileType.enuStocks)
        mnProfileMode = moIni.LoadData(PROFILE_SECT_DESC, "Mode", enuProfileMode.enuEOD)
        mbGlobalScope = moIni.LoadData(PROFILE_SECT_DESC, PROFILE_GLOBAL, False)
        mbProcessDSS = moIni.LoadData("DSS", "Process", False)
        mbFLUsesDSSView = moIni.LoadData("DSS", "FLUsesDSSView", False)
        ' Any type other than futures or funds, including the stocks default, maps to Stock.
        Select Case mnProfileType
            Case enuProfileType.enuFutures
                msSymbolType = "Future" : mnSymbolType = enuSymbolType.enuSymbolTypeFuture
            Case enuProfileType.enuFunds
                msSymbolType = "Fund" : mnSymbolType = enuSymbolType.enuSymbolTypeFund
            Case Else
                msSymbolType = "Stock" : mnSymbolType = enuSymbolType.enuSymbolTypeStock
        End Select
        moDSSSettings.LoadSettings(moIni)
        mbInitialized = True
    End Sub

    ' Creates the profile's settings with the given type and mode; Name must be set first.
    Public Sub Create(ByVal nProfileType As enuProfileType, ByVal nProfileMode As enuProfileMode)
        ' Writes Type and Mode, then forces a reread. Without the forced reread, an already
        ' initialized profile would keep its old type, mode and symbol prefix.
        If moIni Is Nothing Then moIni = New CIni(msProfileDatabase, INI_TABLE)
        moIni.SaveData(PROFILE_SECT_DESC, "Type", nProfileType)
        moIni.SaveData(PROFILE_SECT_DESC, "Mode", nProfileMode)
        Initialize(True)
    End Sub

    ' The first eight letters and digits of the name; when another profile in the PROFILES folder
    ' gives the same, sSuffix and then the following numbers are appended until it is unique.
    Private Function UniqueProfileShortName(ByVal sName As String, ByVal sSuffix As String) As String
        ' Letters and digits are kept in order and cut at eight, so "Gold & Silver Daily" gives
        ' "GoldSilv".
        Dim sStem As String = New String(sName.Where(Function(c) Char.IsLetterOrDigit(c)).Take(8).ToArray())
        Dim sFolder As String = AppPath() & "\PROFILES"
        Dim colTaken As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If IO.Directory.Exists(sFolder) Then
            For Each sFile As String In IO.Directory.GetFiles(sFolder, "*.otp")
                Dim sOther As String = IO.Path.GetFileNameWithoutExtension(sFile)
                ' The profile's own file is skipped by a case-insensitive name compare, so a
                ' profile never collides with itself.
                If String.Compare(sOther, sName, True) <> 0 Then colTaken.Add(New String(sOther.Where(Function(c) Char.IsLetterOrDigit(c)).Take(8).ToArray()))
            Next
        End If
        Dim sShort As String = sStem
        ' sSuffix must parse as an integer. For a taken "GoldSilv" with sSuffix "1", the loop
        ' tries "GoldSilv1", then "GoldSilv2", and so on. The number is appended after the
        ' eight-character stem, so the result can be longer than eight.
        Dim nSuffix As Integer = CInt(sSuffix)
        Do While colTaken.Contains(sShort)
            sShort = sStem & nSuffix
            nSuffix += 1
        Loop
        Return sShort
    End Function

    Public ReadOnly Property IsRTProfile() As Boolean Implements IWorld.IsRTProfile
        Get
            Return ProfileMode = enuProfileMode.enuRT
        End Get
    End Property

    Public ReadOnly Property IsTestProfile() As Boolean Implements IWorld.IsTestProfile
        Get
            Return ProfileMode = enuProfileMode.enuTest
        End Get
    End Property

    Public Property FixedMarketDate() As Boolean
        Get
            ' Each of these properties calls Initialize first, so moIni exists before it is read
            ' or written.
            Initialize()
            Return moIni.LoadData(PROFILE_SECT_DESC, "FixedMarketDate", False)
        End Get
        Set(ByVal value As Boolean)
            Initialize()
            moIni.SaveData(PROFILE_SECT_DESC, "FixedMarketDate", value)
        End Set
    End Property

    Public Property MarketDate() As Date
        Get
            Initialize()
            Return moIni.LoadData(PROFILE_SECT_DESC, "MarketDate", Today)
        End Get
        Set(ByVal value As Date)
            Initialize()
            moIni.SaveData(PROFILE_SECT_DESC, "MarketDate", value)
        End Set
    End Property

    Public Property EnableDataForReports() As Boolean
        Get
            Initialize()
            Return moIni.LoadData("Reports", "EnableData", False)
        End Get
        Set(ByVal value As Boolean)
            Initialize()
            moIni.SaveData("Reports", "EnableData", value)
        End Set
    End Property

    Public Function HasIntradayPeriodicities() As Boolean
        ' Without a period table, the profile is treated as having no intraday periods.
        If goVote Is Nothing Then Return False
        For i As Integer = 0 To goVote.NumPeriods - 1
            If goVote(i).Intraday Then Return True
        Next
        Return False
    End Function

    ' The field and settings of each indicator column (class 'I') shown for the profile's symbol type,
    ' read from the configuration database for a global profile, else from the profile database.
    Public Function GetIndicatorColumns(ByRef asFields() As String, ByRef asSettings() As String) As Integer
        Dim colFields As New List(Of String), colSettings As New List(Of String)
        Initialize()
        ' Initialize runs first so that mbGlobalScope and msSymbolType are loaded. The filter
        ' matches the one in GetIndicatorNamesFromConfig.
        Dim rs As dao.Recordset = If(mbGlobalScope, goGlobals.gdbConfig, goGlobals.gdbProfile).OpenRecordset("SELECT [field], [Settings] FROM [Columns] WHERE [Class]='I' " & _
            "AND (([" & msSymbolType & "FL] IS NOT NULL AND [" & msSymbolType & "FL] > 0) OR ([" & msSymbolType & "FLEasy] IS NOT NULL AND [" & msSymbolType & "FLEasy] > 0))")
        Do While Not rs.EOF
            colFields.Add(Trim(CStr(rs.Fields("field").Value)))
            ' A null Settings value becomes "", so both lists grow together and stay aligned by
            ' index. ReadIndicatorColumnSettings returns False for such an entry.
            colSettings.Add(If(IsDBNull(rs.Fields("Settings").Value), "", CStr(rs.Fields("Settings").Value)))
            rs.MoveNext()
        Loop
        rs.Close()
        asFields = colFields.ToArray()
        asSettings = colSettings.ToArray()
        ' The count equals the length of each returned array. It is 0 when no column matches.
        Return colFields.Count
    End Function

End Class
