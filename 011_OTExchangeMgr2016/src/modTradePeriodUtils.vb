' Collects shared helpers for trade-period work: Win32 interop structures and declarations for
' time-zone and file lookups, date helpers, periodicity-based date differences and size limits,
' and small string helpers for SQL text and null-terminated buffers. GetDateZero anchors a date to
' the preceding Sunday and uses FixDate to drop sub-second parts. SYSTEMTIME can be filled from a
' BinaryReader. TIME_ZONE_INFORMATION needs Initialize called on the very variable that is later
' passed to GetTimeZoneInformation, because it is a value type and a copy would not carry the
' arrays. MyNow returns either the clock or a frozen market date, depending on the shared
' gbFixedMarketDate flag. The time-zone, database and settings globals at the end are only
' declared here and stay Nothing until other code assigns them.
Option Explicit On
Option Strict On
Imports System.IO
Imports DrasaDex
Imports OTUtility2016

Module modTradePeriodUtils

    ' *****************************************************************************************************************************
    ' *****************************************************************************************************************************
    ' TIME FORMAT CONSTANTS AND STRUCTURES
    ' *****************************************************************************************************************************
    ' *****************************************************************************************************************************
    Public Structure SYSTEMTIME
        ''' <summary>
        ''' Eight 16-bit fields in the Win32 SYSTEMTIME order; FromBinary reads them in this same
        ''' order, so reordering them breaks both interop and deserialization.
        ''' </summary>
        Public wYear As Int16
        Public wMonth As Int16
        Public wDayOfWeek As Int16
        Public wDay As Int16
        Public wHour As Int16
        Public wMinute As Int16
        Public wSecond As Int16
        Public wMilliseconds As Int16
        ' ***************************************************************************************************
        ' Routine:  Size
        '
        ' Inputs:
        '
        ' Outputs:
        '
        ' Returns:  Integer
        '
        ' Comments: None.
        ' ***************************************************************************************************
        Public Shared ReadOnly Property Size() As Integer
            Get
                ' sFuncName starts empty and is handed to the exception filter; its content is
                ' appended to the logged stack text.
                Dim sFuncName As String = String.Empty
                Dim lRet As Integer = Nothing
                Try
                    Dim wDummy As Int16 = Nothing
                    ' Len of an Int16 is 2, so the result is 8 * 2 = 16 bytes, the size of the
                    ' eight fields.
                    lRet = 8 * Len(wDummy)

                Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFuncName)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)

                End Try

                ' If an exception was caught, lRet keeps its initial value of 0.
                Return lRet
            End Get
        End Property
        ' ***************************************************************************************************
        ' Routine:  FromBinary
        '
        ' Inputs:
        '
        ' Outputs:
        '
        ' Returns:  Nothing
        '
        ' Comments: None.
        ' ***************************************************************************************************
        Public Sub FromBinary(ByVal oReader As BinaryReader)
            Dim sFuncName As String = String.Empty
            Try
                ' Eight reads of two bytes each consume 16 bytes, the value of Size; the reader
                ' must be positioned at a record written in this exact field order.
                wYear = oReader.ReadInt16
                wMonth = oReader.ReadInt16
                wDayOfWeek = oReader.ReadInt16
                wDay = oReader.ReadInt16
                wHour = oReader.ReadInt16
                wMinute = oReader.ReadInt16
                wSecond = oReader.ReadInt16
                wMilliseconds = oReader.ReadInt16

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFuncName)
                ' When the filter accepts a read failure, the error is logged and swallowed, so
                ' fields read before the failure keep their new values and the later ones keep
                ' their old ones.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)

            End Try

        End Sub

    End Structure
    ' ***************************************************************************************************
    ' System information with respect to OS the app is running on.
    ' Values max are 2147483647
    ' *****************************************************************************************************************************
    Public Structure TIME_ZONE_INFORMATION
        ''' <summary>
        ''' Mirrors the Win32 TIME_ZONE_INFORMATION layout: a bias in minutes, then a standard block
        ''' and a daylight block, each holding a 32-unit UTF-16 name, a SYSTEMTIME transition and
        ''' its own extra bias.
        ''' </summary>
        Dim Bias As Int32
        ''' <summary>
        ''' ByValArray with SizeConst 32 makes the marshaller copy exactly 32 Int16 values inline,
        ''' and VBFixedArray(31) gives bounds 0 to 31, which is also 32 elements.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=32)> _
        <VBFixedArray(31)> Dim StandardName() As Int16
        Dim StandardDate As SYSTEMTIME
        Dim StandardBias As Int32
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=32)> _
        <VBFixedArray(31)> Dim DaylightName() As Int16
        Dim DaylightDate As SYSTEMTIME
        Dim DaylightBias As Int32

        ' ***************************************************************************************************
        ' Routine:  Initialize
        '
        ' Inputs:
        '
        ' Outputs:
        '
        ' Returns:  Nothing
        '
        ' Comments: This method MUST be called before using this structure.
        '           I could not get this puppy to work without the request
        '           for initialization through this method. VB is VERY POOR
        '           at handling fixed size arrays in structures.
        ' ***************************************************************************************************
        Public Sub Initialize()
            Dim sFuncName As String = String.Empty
            Try
                ' An upper bound of 31 creates 32 elements, matching the SizeConst the marshaller
                ' expects; the names can later be read with StringFromWChar and a length of 32.
                ReDim StandardName(31)
                ReDim DaylightName(31)

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFuncName)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)

            End Try

        End Sub

    End Structure

    ' *************************************************************************************************
    ' *************************************************************************************************
    ' Windows derived constructs
    ' *************************************************************************************************
    ' *************************************************************************************************

    Public Const ERROR_BASE As Integer = vbObjectError + 1000
    ''' <summary>
    ''' Error codes are consecutive offsets from ERROR_BASE, which is itself 1000 above
    ''' vbObjectError, so ERROR_GETTIMEZONEINFO equals vbObjectError + 1004.
    ''' </summary>
    Public Const ERROR_INVALIDPC As Integer = ERROR_BASE
    Public Const ERROR_INVALIDDATE As Integer = ERROR_BASE + 1
    Public Const ERROR_INVALIDINTERVAL As Integer = ERROR_BASE + 2
    Public Const ERROR_MAXTBO As Integer = ERROR_BASE + 3
    Public Const ERROR_GETTIMEZONEINFO As Integer = ERROR_BASE + 4

    Public Const MAX_PATH As Short = 260 ' Maximum length of pathname
    ''' <summary>
    ''' &amp;HFFFFFFFF as an Integer literal is -1, the value GetTimeZoneInformation returns on
    ''' failure.
    ''' </summary>
    Public Const TIME_ZONE_ID_INVALID As Integer = &HFFFFFFFF
    ' *****************************************************************************************************************************
    '
    ' Public exchange attribute constants for skipping market days
    ' !!! DONT CHANGE VALUES !!!
    '
    ' *****************************************************************************************************************************
    '
    Public Enum enuDailyBarsInWeekend As Integer
        ''' <summary>
        ''' The values are bit flags: Saturday 1 Or Sunday 2 gives 3 for both days, so a test for
        ''' one day should use And rather than equality; for example, 3 And enuDailyBarsSunday is
        ''' nonzero.
        ''' </summary>
        enuNoDailyBarsInWeekend = 0
        enuDailyBarsSaturday = 1
        enuDailyBarsSunday = 2
        enuDailyBarsBothSundaySaturday = enuDailyBarsSaturday Or enuDailyBarsSunday
    End Enum
    '
    ' *****************************************************************************************************************************
    ' *****************************************************************************************************************************
    ' Microsoft API's
    ' *****************************************************************************************************************************
    ' *****************************************************************************************************************************
    Public Declare Function GetTimeZoneInformation Lib "kernel32" _
                                            (ByRef lpTimeZoneInformation As TIME_ZONE_INFORMATION) As Integer

    ' *************************************************************************************************************************
    ' Windows derived constructs
    ' *************************************************************************************************************************
    Public Declare Function FindFirstFile Lib "kernel32" Alias _
                                                "FindFirstFileA" _
                                                (ByVal lpFileName As String, _
                                                 ByRef lpFindFileData As WIN32_FIND_DATA) _
                                                As Integer

    ''' <summary>
    ''' The A aliases take ANSI strings, which is the default character set of a Declare without
    ''' Unicode or Auto, and this matches the ByValTStr fields of WIN32_FIND_DATA.
    ''' </summary>
    Public Declare Function FindNextFile Lib "kernel32" Alias _
                                                "FindNextFileA" _
                                                (ByVal hFindFile As Integer, _
                                                 ByRef lpFindFileData As WIN32_FIND_DATA) _
                                                As Integer

    ''' <summary>
    ''' Returns the attribute bits as an Integer, or -1 when the path cannot be found.
    ''' </summary>
    Public Declare Function GetFileAttributes Lib "kernel32" Alias _
                                                "GetFileAttributesA" _
                                                (ByVal lpFileName As String) _
                                                As Integer

    ''' <summary>
    ''' Each handle obtained from FindFirstFile is released through this call once the enumeration
    ''' ends.
    ''' </summary>
    Public Declare Function FindClose Lib "kernel32" Alias _
                                                "FindClose" _
                                                (ByVal hFindFile As Integer) _
                                                As Integer

    ''' <summary>
    ''' A 64-bit count of 100-nanosecond intervals, split into a low and a high 32-bit half as Win32
    ''' defines it.
    ''' </summary>
    Public Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure
    ' ***************************************************************************************************
    '
    ' ***************************************************************************************************
    Public Structure WIN32_FIND_DATA
        ''' <summary>
        ''' The field order and the fixed string sizes, 260 for the name and 14 for the short 8.3
        ''' name, must match the Win32 ANSI layout so that FindFirstFile and FindNextFile fill the
        ''' structure correctly.
        ''' </summary>
        Dim dwFileAttributes As Integer
        Dim ftCreationTime As FILETIME
        Dim ftLastAccessTime As FILETIME
        Dim ftLastWriteTime As FILETIME
        ''' <summary>
        ''' The file size is nFileSizeHigh * 2^32 + nFileSizeLow; both fields are signed, so a 3 GB
        ''' file has a low part of 3221225472 that reads here as -1073741824 and needs unsigned
        ''' handling.
        ''' </summary>
        Dim nFileSizeHigh As Integer
        Dim nFileSizeLow As Integer
        Dim dwReserved0 As Integer
        Dim dwReserved1 As Integer

        ''' <summary>
        ''' ByValTStr embeds a fixed 260-character buffer; the returned name ends at a null
        ''' character, and FixZStr cuts the string there.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=MAX_PATH)> _
        <VBFixedString(MAX_PATH)> Dim cFileName As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, sizeconst:=(14))> _
        <VBFixedString(14)> Dim cAlternate As String
    End Structure

    ''' <summary>
    ''' Converts a UTC file time to a local file time; pair it with FileTimeToSystemTime to get
    ''' calendar fields in the SYSTEMTIME structure above. Both calls return nonzero on success.
    ''' </summary>
    Public Declare Function FileTimeToLocalFileTime Lib "kernel32" ( _
                                                    ByRef lpFileTime As FILETIME, _
                                                    ByRef lpLocalFileTime As FILETIME) As Integer

    Public Declare Function FileTimeToSystemTime Lib "kernel32" ( _
                                                    ByRef lpFileTime As FILETIME, _
                                                    ByRef lpSystemTime As SYSTEMTIME) As Integer


    ' *****************************************************************************************************
    ' *****************************************************************************************************
    ' *****************************************************************************************************
    Public Const BASE_TBO_OFFSET As Integer = 500000

    ' *************************************************************************************************
    ' *************************************************************************************************
    ' TRADE PERIOD OFFSET COMPUTATION UTILITY ROUTINES
    ' *************************************************************************************************
    Public Function GetDateZero(ByVal dDate As Date _
                    , ByRef dDiffDateZero As Date) _
        As Date

        ' Truncating to whole seconds first means both the Sunday anchor and the returned
        ' difference ignore milliseconds.
        dDate = FixDate(dDate)
        ' *****************************************************************************************************
        ' Break date into days only and time components of date only
        ' *****************************************************************************************************
        GetDateZero = dDate.Date
        ' *****************************************************************************************************
        ' Start at anchor date from which all offsets are computed
        ' *****************************************************************************************************
        Do Until GetDateZero.DayOfWeek = DayOfWeek.Sunday
            ' Steps back one day at a time until it reaches Sunday, so it runs at most six times,
            ' and a date that is already a Sunday is its own anchor; for example, a Wednesday at
            ' 10:30 steps back three days to Sunday 00:00.
            GetDateZero = GetDateZero.AddDays(-1.0)
        Loop
        ' The offset from Sunday midnight is packed into a Date built from ticks, so it lies in
        ' the first week after the minimum Date; the Wednesday 10:30 example yields three days and
        ' 10:30 after that minimum. The ByRef parameter hands this offset back to the caller along
        ' with the Sunday result.
        dDiffDateZero = FixDate(New Date(dDate.Subtract(GetDateZero).Ticks))

    End Function
    Public Function FixDate(ByVal dDate As DateTime) As DateTime
        ' Rebuilds the value from its year through second parts, discarding milliseconds and
        ' smaller ticks; the Kind is not carried over, so the result is Unspecified.
        FixDate = New Date(dDate.Year, dDate.Month, dDate.Day, dDate.Hour, dDate.Minute, dDate.Second)
    End Function
    Public Function TimeValueEx(ByVal dDate As Date) As Date

        ' TimeSerial places the time on the base date, so the date part and any milliseconds are
        ' dropped and only the hours, minutes and seconds remain.
        TimeValueEx = TimeSerial(Hour(dDate), Minute(dDate), Second(dDate))

    End Function
    ' *****************************************************************************************************************************
    ' *****************************************************************************************************************************
    ' Routine: SQLFixup
    '
    ' Inputs:  sStr         - The string to scan for single quotation marks and pipe characters and
    '                         replace them with a Chr() concatenation.
    ' Outputs: None.
    ' Returns: String       - Passed in string with the characters replaced.
    ' *****************************************************************************************************************************
    ' *****************************************************************************************************************************
    Public Function SQLFixup(ByVal sStr As String) As String
        ' *************************************************************************************************
        ' This public function is needed in order to allow insertion of strings into sql statements that
        ' may well contain single quotes, e.g. a fund contained within a master portfolio whose name holds
        ' an apostrophe, hence the select statement fails on reading all OTJournalEntries records at
        ' startup, or after any other select on the OTJournalEntries table.
        ' *************************************************************************************************
        ReplaceChar(sStr, "'", "' & Chr(39)  & '", vbBinaryCompare, False)
        ' Pipes get the same treatment with Chr(124). Because bAll is False, the scan resumes
        ' after each inserted text, so the quotes inside the replacement are not replaced again;
        ' for example, O'Neil becomes O' & Chr(39) & 'Neil inside the SQL literal.
        ReplaceChar(sStr, "|", "' & Chr(124)  & '", vbBinaryCompare, False)

        SQLFixup = sStr

    End Function

    ''' <summary>
    ''' Edits sStr in place: each match is rebuilt as the left part, then the replacement, then the
    ''' right part after the matched text.
    ''' </summary>
    Public Sub ReplaceChar(ByRef sStr As String _
                        , ByVal sChar As String _
                        , ByVal sReplace As String _
                        , ByVal nCompareMode As CompareMethod _
                        , ByVal bAll As Boolean _
                    )
        Dim sLeftStr As String
        Dim sRightStr As String
        Dim i As Integer
        Dim nPos As Integer

        i = 0
        nPos = InStr(1, sStr, sChar, nCompareMode)  '1st with which we need to deal
        ' The counter i grows only in the bAll branch, which caps that mode at 200 replacements;
        ' that mode rescans from position 1, so without the cap a replacement containing sChar
        ' would loop forever.
        Do While nPos > 0 And i < 200
            sLeftStr = Left$(sStr, nPos - 1)
            sLeftStr = sLeftStr & sReplace
            sRightStr = Mid(sStr, nPos + Len(sChar))
            sLeftStr = sLeftStr & sRightStr
            sStr = sLeftStr
            If bAll Then
                nPos = InStr(1, sStr, sChar, nCompareMode)
                i = i + 1
            Else
                ' Searching from nPos + Len(sReplace) starts just past the inserted text; with
                ' "a'b'" and a quote, the quote at position 2 is replaced, then the search skips
                ' the replacement and finds the second quote.
                nPos = InStr(nPos + Len(sReplace), sStr, sChar, nCompareMode)
            End If
        Loop

    End Sub

    ' *****************************************************************************************************************************
    ' This public function formats a Date as a US date string
    ' MM/DD/YYYY HH:MM:SS
    ' *****************************************************************************************************************************
    Public Function DateFormatToUS(ByVal dDate As Date) As String

        ' Built from zero-padded numeric parts and literal separators rather than a culture
        ' format, so the output is month/day/year with a 24-hour time regardless of regional
        ' settings; for example, month 3, day 7, 15:05:09 gives "03/07/<year> 15:05:09".
        DateFormatToUS = Format$(Month(dDate), "00") & "/" & _
                        Format$(dDate.Day, "00") & "/" & _
                        Format$(Year(dDate), "0000") & " " & _
                        Format$(Hour(dDate), "00") & ":" & _
                        Format$(Minute(dDate), "00") & ":" & _
                        Format$(Second(dDate), "00")

    End Function
    ' *****************************************************************************************************************************
    ' *****************************************************************************************************************************
    ' Convert to standard big-endian character string from array of integers
    ' Work around for Visual Basic maddness of subtype as UNICODE, can only
    ' alter to ANSI char by char.
    ' *****************************************************************************************************************************
    ' *****************************************************************************************************************************
    Public Function StringFromWChar(ByRef awString() As Int16, ByVal nLen As Int16) As String
        Dim nIndex As Integer
        ' sBuffer starts as Nothing, so an array whose first element is 0 returns Nothing rather
        ' than an empty string.
        Dim sBuffer As String = Nothing
        Try
            ' Stops at the first zero, which is the null terminator, or after nLen elements. Each
            ' Int16 becomes one UTF-16 character; values at or above &H8000 are negative, and ChrW
            ' accepts them through CInt as codes down to -32768.
            For nIndex = 0 To nLen - 1
                If awString(nIndex) = 0 Then Exit For
                sBuffer = sBuffer & ChrW(CInt(awString(nIndex)))
            Next

            StringFromWChar = sBuffer

        Catch ex As Exception
            sBuffer = ""
            For nIndex = 0 To nLen - 1
                ' The catch logs the raw element values as a comma-separated list before logging
                ' the exception itself.
                sBuffer = sBuffer & Format$(awString(nIndex), "") & ","
            Next

            Log("StringFromWChar: WString=" & sBuffer)
            LogError(ex, Err.Number, ex.Message, False)

            ' Any failure gives the caller an empty string.
            StringFromWChar = ""
        End Try

    End Function
    ' *****************************************************************************************************************************
    ' Fix for strings from an API that return a null terminated string.
    ' Trim is passed a null length string; therefore remove the null and all subsequent characters.
    ' *****************************************************************************************************************************
    Public Sub FixZStr(ByRef sz As String)
        Dim nPos As Integer

        ' InStr returns 0 when there is no null, which leaves the string whole; otherwise
        ' everything from the first null onward is cut, so "abc" & Chr(0) & "xyz" becomes "abc".
        nPos = InStr(sz, Chr(0))
        If (nPos > 0) Then sz = Left$(sz, nPos - 1)

        ' Leading and trailing spaces are trimmed after the cut.
        sz = Trim$(sz)

    End Sub
    '
    ' *****************************************************************************************************************************
    ' Routine:  SafeGetAttr
    '
    ' Inputs:   sPath       - The file/directory with path to get information from.
    '
    ' Outputs:  None.
    '
    ' Returns:  Integer.    - The file/directory attribute if it exists.
    '                         OR 0 (vbNormalFile) if it does not exist.
    '
    ' Comments: Does not return/set Err object.
    ' *****************************************************************************************************************************
    Public Function SafeGetAttr(ByVal sPath As String) As Microsoft.VisualBasic.FileAttribute
        ' On Error Resume Next lets GetAttr fail on a missing path without raising; the failed
        ' assignment is skipped and the Normal default of 0 set just before stays as the result.
        On Error Resume Next

        SafeGetAttr = Microsoft.VisualBasic.FileAttribute.Normal

        SafeGetAttr = GetAttr(sPath)

        ' Clearing the error means a caller that checks Err afterwards sees none.
        Err.Clear()

    End Function
    ' *****************************************************************************************************
    ' Routine:  CalcDateDiffPC
    '
    ' Inputs:   
    '
    ' Outputs:  
    '
    ' Returns:  
    '
    ' Comments: None.
    ' *****************************************************************************************************
    Public Function CalcDateDiffPC(ByVal nPeriodicity As enuPeriodicity, _
                                        ByVal nCompression As Short, _
                                        ByVal dDate1 As Date, _
                                        ByVal dDate2 As Date) As Integer

        ' Returns the number of periods from dDate1 to dDate2, which is negative when dDate2 is
        ' earlier.
        Select Case nPeriodicity
            Case enuPeriodicity.enuPeriodMinutes
                If nCompression > 0 Then
                    ' The minute count is divided by the compression and rounded by CInt using
                    ' banker's rounding: 150 minutes at compression 60 is 2.5 and gives 2, while
                    ' 210 minutes is 3.5 and gives 4.
                    CalcDateDiffPC = CInt(DateDiff(DateInterval.Minute, dDate1, dDate2) / nCompression)
                Else
                    ' A zero or negative compression returns 0 instead of dividing.
                    CalcDateDiffPC = 0
                End If

            Case enuPeriodicity.enuPeriodDaily
                CalcDateDiffPC = CInt(DateDiff(DateInterval.Day, dDate1, dDate2))

            Case enuPeriodicity.enuPeriodWeekly
                ' WeekOfYear counts week boundaries using DateDiff's default first day of week,
                ' Sunday, the same weekday that GetDateZero anchors to.
                CalcDateDiffPC = CInt(DateDiff(DateInterval.WeekOfYear, dDate1, dDate2))

            Case enuPeriodicity.enuPeriodMonthly
                ' Month, quarter and year count the calendar boundaries crossed, so the last day
                ' of one month to the first day of the next counts as 1; compression does not
                ' apply to these cases.
                CalcDateDiffPC = CInt(DateDiff(DateInterval.Month, dDate1, dDate2))

            Case enuPeriodicity.enuPeriodQuarterly
                CalcDateDiffPC = CInt(DateDiff(DateInterval.Quarter, dDate1, dDate2))

            Case enuPeriodicity.enuPeriodYearly
                CalcDateDiffPC = CInt(DateDiff(DateInterval.Year, dDate1, dDate2))

            Case Else
                ' Any other periodicity returns -1, the same value as a difference of one period
                ' backward.
                CalcDateDiffPC = -1

        End Select

    End Function

    ' *****************************************************************************************************
    ' Routine:  MaxTBOSize
    '
    ' Inputs:   nres for MD based periodicity's
    '           nPeriodicity - Time/Non-time based periodicity.
    '           nCompression -
    '
    ' Outputs:  None.
    '
    ' Returns:  
    ' *****************************************************************************************************
    Public Function MaxTBOSize(ByVal nPeriodicity As enuPeriodicity, _
                                ByVal nCompression As Short) As Integer

        ' The non-time-based test runs before the Select, so any periodicity it accepts gets
        ' BASE_TBO_OFFSET and never reaches the Select's fallback of 10000.
        If CPeriod.IsNonTimeBased(nPeriodicity) Then
            MaxTBOSize = BASE_TBO_OFFSET
            Exit Function
        End If
        Select Case nPeriodicity
            Case enuPeriodicity.enuPeriodMinutes
                MaxTBOSize = BASE_TBO_OFFSET
            Case enuPeriodicity.enuPeriodDaily
                MaxTBOSize = 14000
            Case enuPeriodicity.enuPeriodWeekly
                MaxTBOSize = 2250
            Case enuPeriodicity.enuPeriodMonthly
                MaxTBOSize = 480
            Case enuPeriodicity.enuPeriodQuarterly
                MaxTBOSize = 160
            Case enuPeriodicity.enuPeriodYearly
                MaxTBOSize = 40
            Case Else
                MaxTBOSize = 10000
        End Select

    End Function
    ' *****************************************************************************************************
    ' Routine:  IsIntradayPeriodicity
    '
    ' Inputs:   nPeriodicity    - Time/Non-time based periodicity.
    '
    ' Outputs:  None.
    '
    ' Returns:  Boolean         - TRUE or FALSE.
    ' *****************************************************************************************************
    Public Function IsIntradayPeriodicity(ByVal nPeriodicity As enuPeriodicity) As Boolean

        ' Delegates to CPeriod, so this module and CPeriod classify periodicities the same way.
        IsIntradayPeriodicity = CPeriod.IsIntradayPeriodicity(nPeriodicity)

    End Function
    ' *****************************************************************************************************
    ' Careful where used. We need to keep all compressed history
    ' live objects in sync so everyone gets their AMAs on the fly
    ' new values to track with the market. we no longer run a
    ' service to keep all tables up to date on a regular basis.
    '
    ' gbFixedMarketDate is always FALSE at market run time. It is
    ' only allowed to be TRUE when our utilities for rebuilding
    ' database tables, or filling daily market data is running
    '
    Public gbFixedMarketDate As Boolean
    ''' <summary>
    ''' gdMarketDate is read only while gbFixedMarketDate is True and is returned as-is, including
    ''' its time part, so it should be set before the flag is raised.
    ''' </summary>
    Public gdMarketDate As Date
    Public Function MyNow() As Date

        ' The fixed date does not advance, so repeated calls return the same value, while Now
        ' returns the local clock.
        If gbFixedMarketDate Then
            MyNow = gdMarketDate
        Else
            MyNow = Now
        End If

    End Function
    ' *****************************************************************************************************
    ' *****************************************************************************************************
    ' Routine:  GetOSVersion
    '
    ' Inputs:
    '
    ' Outputs:
    '
    ' Returns:  enuOSVersion 
    '
    ' Comments:
    ' *****************************************************************************************************
    ' *****************************************************************************************************
    Public Enum enuOSVersion
        ''' <summary>
        ''' These values are the results of GetOSVersion; enuError is also the starting value, and
        ''' it is kept when the platform matches none of the cases.
        ''' </summary>
        enuWinNT351 = 0 ' Operating system is Windows NT 3.51. 
        enuWinNT40 = 1 '   Windows NT 4.0, Service Pack 3. 
        enuWin2000 = 2 ' Windows 2000. 
        enuWinXP = 3 '   Windows XP. 
        enuWinServer2003 = 4 ' Windows Server 2003. 
        enuWinNTx = 5 ' Another Win NT OS
        enuWinVista = 6 ' Ver 6.0
        enuWin95 = 7 '   Windows 95. 
        enuWin98 = 8 '   Windows 98. 
        enuWinMe = 9 '   Windows Me. 
        enuWin9x = 10 ' Another Win 9x OS
        enuWin32s = 11 ' Win32s on Windows 3.1. 
        enuError = 12
    End Enum
    ' *****************************************************************************************************
    ' *****************************************************************************************************

    Public Function GetOSVersion() As enuOSVersion

        GetOSVersion = enuOSVersion.enuError

        Select Case Environment.OSVersion.Platform
            Case PlatformID.Win32NT
                ' Major versions 3 and 4 map to NT 3.51 and NT 4.0, version 5 is split by its
                ' minor number, every 6.x maps to enuWinVista, and anything higher becomes
                ' enuWinNTx.
                Select Case Environment.OSVersion.Version.Major
                    Case Is = 3
                        GetOSVersion = enuOSVersion.enuWinNT351
                    Case Is = 4
                        GetOSVersion = enuOSVersion.enuWinNT40
                    Case Is = 5
                        Select Case Environment.OSVersion.Version.Minor
                            Case Is = 0 ' Ver 5.0
                                GetOSVersion = enuOSVersion.enuWin2000
                            Case Is = 1 ' Ver 5.1
                                GetOSVersion = enuOSVersion.enuWinXP
                            Case Is = 2 ' Ver 5.2
                                GetOSVersion = enuOSVersion.enuWinServer2003
                            Case Else
                                GetOSVersion = enuOSVersion.enuWinNTx ' Another Win NT OS
                        End Select
                    Case Is = 6 ' Ver 6.0
                        GetOSVersion = enuOSVersion.enuWinVista
                    Case Else
                        GetOSVersion = enuOSVersion.enuWinNTx ' Another Win NT OS

                End Select

            Case PlatformID.Win32Windows
                ' The tests run in order: major at most 4 with minor 0 is Win95, 4.10 is Win98,
                ' and 4.90 or above, or any major above 4, is WinMe. And binds tighter than Or, so
                ' the WinMe condition reads as (major 4 and minor >= 90) or major > 4; all other
                ' values fall to enuWin9x.
                If Environment.OSVersion.Version.Major <= 4 And Environment.OSVersion.Version.Minor <= 0 Then
                    GetOSVersion = enuOSVersion.enuWin95
                ElseIf Environment.OSVersion.Version.Major = 4 And Environment.OSVersion.Version.Minor = 10 Then
                    GetOSVersion = enuOSVersion.enuWin98
                ElseIf Environment.OSVersion.Version.Major = 4 And Environment.OSVersion.Version.Minor >= 90 _
                        Or Environment.OSVersion.Version.Major > 4 Then
                    GetOSVersion = enuOSVersion.enuWinMe
                Else
                    GetOSVersion = enuOSVersion.enuWin9x ' Another Win 9x OS
                End If

            ' Platforms outside these three cases keep enuError.
            Case PlatformID.Win32S
                GetOSVersion = enuOSVersion.enuWin32s

        End Select

    End Function


    ''' <summary>
    ''' TimeSpan cannot be a Const, so these steps of one second, one minute and one hour are public
    ''' fields that any code can reassign.
    ''' </summary>
    Public DATE_SECOND As New TimeSpan(0, 0, 1)
    Public DATE_MINUTE As New TimeSpan(0, 1, 0)
    Public DATE_HOUR As New TimeSpan(1, 0, 0)


    ''' <summary>
    ''' One millisecond; dates that have passed through FixDate differ by whole seconds, so any
    ''' nonzero difference between them exceeds this value.
    ''' </summary>
    Public DATE_EPSILON As New TimeSpan(0, 0, 0, 0, 1)

    Public Const COMPRESSION_LOADDATA As Short = 1
    ''' <summary>
    ''' The zero Date, which equals an unset Date variable or Nothing, so a Date that was never
    ''' assigned compares equal to it.
    ''' </summary>
    Public Const DATE_INVALID As Date = #12:00:00 AM#


    ''' <summary>
    ''' VB date literals are always written month/day/year, whatever the regional settings.
    ''' </summary>
    Public Const DATE_EARLIEST As Date = #1/1/1970#
    Public Const DATE_LATEST As Date = #1/18/2038#


    ''' <summary>
    ''' These globals are only declared here and are Nothing until other code assigns them.
    ''' </summary>
    Public goTZManager As CTimeZonesManager
    Public goSystemTimeZone As CTimeZone


    Public gdbExchanges As CADOConnection

    ''' <summary>
    ''' The settings file name, the CIni object and gsAppPath also start as Nothing and are not set
    ''' in this module.
    ''' </summary>
    Public gsSettingsFile As String
    Public goIni As CIni

    Public gsAppPath As String

    Public Const DATE_ANCHOR_DAILY As Date = #10/23/1989#


    ''' <summary>
    ''' This literal falls on a Sunday, the same weekday that GetDateZero anchors to.
    ''' </summary>
    Public Const TP_RootDate As Date = #1/4/1998#


End Module
