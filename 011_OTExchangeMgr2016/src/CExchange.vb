Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' An exchange of the exchanges database: its description, time zone and weekly trading sessions. Session days
' are week days (1 = Sunday) and times are the exchange's own; the database keeps the times in GMT.
Public Class CExchange

    ''' <summary>
    ''' One weekly session. Separate start and end weekdays let a session run past midnight into a
    ''' later day, and only the time-of-day part of the two dates is used later.
    ''' </summary>
    Private Structure TypeSession
        Dim sName As String
        Dim nStartWDay As Integer
        Dim dStartTime As Date
        Dim nEndWDay As Integer
        Dim dEndTime As Date
    End Structure

    ' The day the session times are stored on, so that the GMT times convert back to the same clock times.
    Private Const SESSION_DATE As Date = #1/1/1970#

    ''' <summary>
    ''' Session index n is the list position. Load fills the list in [Session] order and Save writes
    ''' n back as [Session], so the order survives a save and reload.
    ''' </summary>
    Private ReadOnly mcolSessions As New List(Of TypeSession)
    Public Country As String = ""
    Public Name As String = ""
    Public Description As String = ""
    Public ExchangeType As String = ""
    Public ItemsTraded As String = ""
    Public TimeZone As enuNSTimeZone = enuNSTimeZone.enuTZEastern
    ''' <summary>
    ''' Stored and loaded as a Short. CreateDatabase sets it to the exchange's position in its seed
    ''' list (0, 1, 2).
    ''' </summary>
    Public IndexOfTradeSession As Short

    Public ReadOnly Property SessionCount() As Integer
        Get
            Return mcolSessions.Count
        End Get
    End Property

    ''' <summary>
    ''' Each getter and setter indexes the list directly, so n must lie in 0 to SessionCount - 1;
    ''' any other value makes the List throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetSessionName(ByVal n As Integer) As String
        Return mcolSessions(n).sName
    End Function
    Public Function GetSessionStartWDay(ByVal n As Integer) As Integer
        Return mcolSessions(n).nStartWDay
    End Function
    Public Function GetSessionEndWDay(ByVal n As Integer) As Integer
        Return mcolSessions(n).nEndWDay
    End Function
    Public Function GetSessionStartTime(ByVal n As Integer) As Date
        Return mcolSessions(n).dStartTime
    End Function
    Public Function GetSessionEndTime(ByVal n As Integer) As Date
        Return mcolSessions(n).dEndTime
    End Function

    Public Sub SetSessionName(ByVal n As Integer, ByVal sName As String)
        ' TypeSession is a structure, so mcolSessions(n) returns a copy. The changed copy must be
        ' written back, or the edit is lost. The other setters follow the same read, change,
        ' write-back pattern.
        Dim t As TypeSession = mcolSessions(n) : t.sName = sName : mcolSessions(n) = t
    End Sub
    Public Sub SetSessionStartWDay(ByVal n As Integer, ByVal nWDay As Integer)
        Dim t As TypeSession = mcolSessions(n) : t.nStartWDay = nWDay : mcolSessions(n) = t
    End Sub
    Public Sub SetSessionEndWDay(ByVal n As Integer, ByVal nWDay As Integer)
        Dim t As TypeSession = mcolSessions(n) : t.nEndWDay = nWDay : mcolSessions(n) = t
    End Sub
    Public Sub SetSessionStartTime(ByVal n As Integer, ByVal dTime As Date)
        Dim t As TypeSession = mcolSessions(n) : t.dStartTime = TimeValueEx(dTime) : mcolSessions(n) = t
    End Sub
    Public Sub SetSessionEndTime(ByVal n As Integer, ByVal dTime As Date)
        Dim t As TypeSession = mcolSessions(n) : t.dEndTime = TimeValueEx(dTime) : mcolSessions(n) = t
    End Sub

    ''' <summary>
    ''' Appends the new session at index SessionCount - 1. Hour and minute go through TimeSerial
    ''' with zero seconds, so (9, 30) gives 9:30. Weekdays are stored as given, without checks.
    ''' </summary>
    Public Sub AddSession(ByVal nStartWDay As Integer, ByVal nStartHour As Integer, ByVal nStartMinute As Integer, ByVal nEndWDay As Integer, ByVal nEndHour As Integer, ByVal nEndMinute As Integer, Optional ByVal sName As String = "")
        Dim t As TypeSession
        t.sName = sName
        t.nStartWDay = nStartWDay
        t.dStartTime = TimeSerial(nStartHour, nStartMinute, 0)
        t.nEndWDay = nEndWDay
        t.dEndTime = TimeSerial(nEndHour, nEndMinute, 0)
        mcolSessions.Add(t)
    End Sub

    ''' <summary>
    ''' Later sessions move down one index; Save renumbers them from 0.
    ''' </summary>
    Public Sub RemoveSession(ByVal n As Integer)
        mcolSessions.RemoveAt(n)
    End Sub

    ' Reads the exchange and its sessions; False when the database has no such exchange.
    Public Function Load(ByVal sCountry As String, ByVal sName As String) As Boolean
        Dim bFound As Boolean
        ' Reads every ExchangeInfo row and matches in code with IsExchange, so country and name
        ' match regardless of case.
        Dim rs As Common.DbDataReader = gdbExchanges.GetDataReader("SELECT * FROM [ExchangeInfo]")
        Do While rs.Read
            If IsExchange(rs, "Name", sCountry, sName) Then
                ' Country and Name are taken from the row, so the stored spelling replaces the
                ' caller's casing.
                Country = rs("Country") : Name = rs("Name")
                Description = StringScreenForNull(rs, "Description", "")
                ExchangeType = StringScreenForNull(rs, "Type", "")
                ItemsTraded = StringScreenForNull(rs, "Items Traded", "")
                ' TimeZone must be set here, before the sessions are read, because their
                ' conversion from GMT below uses it.
                TimeZone = Int16ScreenForNull(rs, "TimeZoneID", enuNSTimeZone.enuTZEastern)
                IndexOfTradeSession = Int16ScreenForNull(rs, "IndexOfTradeSession", 0)
                bFound = True
                Exit Do
            End If
        Loop
        rs.Close()
        ' When no row matches, the method returns before touching the session list, so the
        ' sessions already held stay as they were.
        If Not bFound Then Return False
        mcolSessions.Clear()
        ' The second reader is opened only after the first is closed. The ORDER BY keeps list
        ' indexes in step with the [Session] numbers that Save writes.
        rs = gdbExchanges.GetDataReader("SELECT * FROM [Exchanges] ORDER BY [Session]")
        Do While rs.Read
            If IsExchange(rs, "Name", Country, Name) Then
                Dim t As TypeSession
                t.sName = StringScreenForNull(rs, "Name Of Session", "")
                ' A default of 2 is Monday under VB's Weekday numbering, where Sunday is 1.
                t.nStartWDay = Int16ScreenForNull(rs, "Start WDay", 2)
                t.nEndWDay = Int16ScreenForNull(rs, "End WDay", 2)
                ' Stored times sit on SESSION_DATE in GMT and are shifted into the exchange's zone
                ' with DST applied for that date. For a zone at UTC-5 on that day, a stored 14:30
                ' becomes 9:30. Only the time is kept; the weekday columns are read unchanged.
                t.dStartTime = TimeValueEx(goTZManager.ConvertDate(DateScreenForNull(rs, "Start Time", SESSION_DATE), enuNSTimeZone.enuTZGMT, TimeZone, False))
                t.dEndTime = TimeValueEx(goTZManager.ConvertDate(DateScreenForNull(rs, "End Time", SESSION_DATE), enuNSTimeZone.enuTZGMT, TimeZone, False))
                mcolSessions.Add(t)
            End If
        Loop
        rs.Close()
        Return True
    End Function

    ' Writes the exchange and its sessions, replacing what the database held for it.
    Public Sub Save()
        Const KEY As String = "PARAMETERS pCountry Text, pName Text; "
        ' Deleting both the info row and all session rows before inserting makes Save a full
        ' replace. Re-saving therefore never leaves stale sessions behind.
        gdbExchanges.Execute(KEY & "DELETE FROM [ExchangeInfo] WHERE [Country]=pCountry AND [Name]=pName", Country, Name)
        gdbExchanges.Execute(KEY & "DELETE FROM [Exchanges] WHERE [Country]=pCountry AND [Name]=pName", Country, Name)
        ' NumberOfSessions records the current count. The zone is written both as its number and
        ' as its enum name.
        gdbExchanges.Execute("PARAMETERS pCountry Text, pName Text, pDescription Text, pType Text, pItems Text, pSessions Short, pIndex Short, pTZ Short, pTZName Text; " &
            "INSERT INTO [ExchangeInfo] ([Country], [Name], [Description], [Type], [Items Traded], [NumberOfSessions], [IndexOfTradeSession], [TimeZoneID], [Time Zone]) " &
            "VALUES (pCountry, pName, pDescription, pType, pItems, pSessions, pIndex, pTZ, pTZName)",
            Country, Name, Description, ExchangeType, ItemsTraded, CShort(mcolSessions.Count), IndexOfTradeSession, CShort(TimeZone), TimeZone.ToString())
        For n As Integer = 0 To mcolSessions.Count - 1
            ' This is the inverse of Load. The exchange clock time is placed on SESSION_DATE and
            ' converted to GMT, so 9:30 in a zone at UTC-5 is stored as 14:30 and reads back as
            ' 9:30.
            gdbExchanges.Execute("PARAMETERS pCountry Text, pName Text, pSession Short, pSessionName Text, pStartWDay Short, pStart DateTime, pEndWDay Short, pEnd DateTime; " &
                "INSERT INTO [Exchanges] ([Country], [Name], [Session], [Name Of Session], [Start WDay], [Start Time], [End WDay], [End Time]) " &
                "VALUES (pCountry, pName, pSession, pSessionName, pStartWDay, pStart, pEndWDay, pEnd)",
                Country, Name, CShort(n), mcolSessions(n).sName, CShort(mcolSessions(n).nStartWDay),
                goTZManager.ConvertDate(SESSION_DATE + mcolSessions(n).dStartTime.TimeOfDay, TimeZone, enuNSTimeZone.enuTZGMT, False),
                CShort(mcolSessions(n).nEndWDay),
                goTZManager.ConvertDate(SESSION_DATE + mcolSessions(n).dEndTime.TimeOfDay, TimeZone, enuNSTimeZone.enuTZGMT, False))
        Next
    End Sub

    Friend Shared Function IsExchange(ByVal rs As IDataRecord, ByVal sNameField As String, ByVal sCountry As String, ByVal sName As String) As Boolean
        ' The comparison ignores case. sNameField lets the Holidays table match on its [Exchange]
        ' column. A null Country or name column makes CStr throw.
        Return String.Compare(CStr(rs("Country")), sCountry, True) = 0 AndAlso String.Compare(CStr(rs(sNameField)), sName, True) = 0
    End Function

End Class
