' Wraps an IPosition handed to the constructor and exposes its values as read-only properties
' tagged with the Editor.COTLanguageFunctions and Editor.CProperty attributes. Every getter runs
' the same steps in the same order: it checks OTStarted, then checks that a position was supplied,
' then reads from moPosition. Either failed check logs a critical message and returns a fixed
' fallback value instead of throwing. Shares, IsLong and IsShort combine AggregateQuantity and
' CloseableQuantity rather than reading one field, and _Dump joins every public property into one
' comma-separated line.
Imports DrasaDex

Public Class PositionObject

    ''' <summary>
    ''' _CATEGORY and _NAMESPACE are passed to each Editor.CProperty attribute in this class, so
    ''' every property is registered under the same category and namespace; changing either value
    ''' moves all of them together.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Const _CATEGORY = "Position Object"
    Private Const _NAMESPACE = "oPosition"

    ''' <summary>
    ''' Set once by the constructor and only read afterwards. Each property reads it at call time
    ''' and nothing is cached here, so every read goes back to the IPosition instance.
    ''' </summary>
    Private moPosition As IPosition


#Region "Position Properties"

#Region "Name Of Symbol"
    ''' <summary>
    ''' Returns moPosition.Symbol unchanged. When OTStarted fails or no position was supplied it
    ''' logs and returns an empty string.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("Symbol", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property Symbol() As String
        Get
            ' Starts empty so the text written to the log is always defined, even when the
            ' exception filter adds no native details.
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                ' This check comes before the null check, so when OT is not started and the
                ' position is missing, only the OT message is logged for this read.
                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If

                ' The constructor accepts Nothing without complaint, so a missing position only
                ' shows up here. It is reported on each property read rather than once at
                ' construction.
                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If

                Return moPosition.Symbol


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                ' The When filter runs FilterNativeException before the Catch body, while
                ' GetExceptionPointers still describes the exception in flight. If the filter
                ' returns False, the exception leaves this getter uncaught. After logging, the
                ' getter reaches End Get and returns the type default, which is Nothing for a
                ' String, not the empty string from the guards.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "Name Of Country"
    ''' <summary>
    ''' Same guard-then-read steps as Symbol, returning moPosition.Country, or an empty string when
    ''' a guard fails.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("Country", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property Country() As String
        Get
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If

                Return moPosition.Country


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                ' Falling through after this log returns Nothing, so callers can see either
                ' Nothing or an empty string as a failure value.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "Name Of Exchange"
    ''' <summary>
    ''' Returns moPosition.Exchange after the same two guards, or an empty string when either guard
    ''' fails.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("Exchange", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property Exchange() As String
        Get
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If

                Return moPosition.Exchange


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
        End Property
#End Region

#Region "Symbol Type"
    ''' <summary>
    ''' Carries neither editor attribute and has no Try block. An exception raised while reading
    ''' moPosition.SymbolType goes straight to the caller without being logged.
    ''' </summary>
    <CLSCompliant(False)> _
    Public ReadOnly Property _SymbolType() As enuSymbolType
        Get
            If OTStarted() = False Then
                Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                ' -1 is converted to enuSymbolType as the fallback value, so callers must test for
                ' -1 to detect a failed guard.
                Return -1
            End If

            If moPosition Is Nothing Then
                Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                Return -1
            End If

            Return moPosition.SymbolType
        End Get
    End Property
#End Region


#Region "Shares Of Position"
    ''' <summary>
    ''' The number of open (not yet closed) shares
    ''' Note: this value is cumulated for both "Closeable" and standard positions i.e. cumulated for both T+0 and T+n positions.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("Shares", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property Shares() As Single
        Get
            ' The doc comment describes the summing and the dropped sign. For example,
            ' AggregateQuantity 300 and CloseableQuantity 100 give 400, and both quantities at
            ' zero give 0. That 0 cannot be told apart from the guard fallback without the log.
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                ' Returns 0.0 here, which also means that a caller reading Shares alone cannot
                ' tell "not started" from a flat position.
                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If


                ' The sign is dropped, so -200 and 200 both come back as 200. Direction must be
                ' read from IsLong or IsShort. AggregateQuantity and CloseableQuantity are summed
                ' into this value.
                Return Math.Abs(moPosition.AggregateQuantity + moPosition.CloseableQuantity) 'abs() will only have effect for short 'open' positions


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                ' After logging, the getter reaches End Get and returns 0 as the Single default.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "Is Position Long?"
    ''' <summary>
    ''' True when either quantity is above zero; it does not test the sum.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("IsLong", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property IsLong() As Boolean
        Get
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If

                ' Example: AggregateQuantity 0 and CloseableQuantity 50 gives True. Both at 0
                ' gives False, which is also the value returned when a guard fails.
                Return (moPosition.AggregateQuantity > 0.0F) OrElse (moPosition.CloseableQuantity > 0.0F)

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "Is Position Short?"
    ''' <summary>
    ''' Mirrors IsLong with a below-zero test on each quantity separately.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
       <Editor.CProperty("IsShort", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property IsShort() As Boolean
        Get
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If

                ' Example: AggregateQuantity -100 and CloseableQuantity 0 gives True. Because each
                ' quantity is tested on its own, quantities of 100 and -40 make both IsLong and
                ' IsShort return True.
                Return (moPosition.AggregateQuantity < 0) OrElse (moPosition.CloseableQuantity < 0)


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                ' After logging, the getter falls through and returns False, the same value as the
                ' guards and as a flat position.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "What Was The Entry Date Of The Given Position"
    ''' <summary>
    ''' if moPosition has closed positions, the FIRST entry date of closed positions maybe better, as the properties read out here, are taken from 
    ''' the AggregateInstrument
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("EntryDate", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property EntryDate() As DateTime
        Get
            ' Returns moPosition.EntryDate directly. The two guards return 1 January 1970 as a
            ' fallback date.
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    ' Callers that test for this fallback should also expect DateTime.MinValue,
                    ' which the getter returns if the catch block runs and execution reaches End
                    ' Get.
                    Return #1/1/1970#
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return #1/1/1970#
                End If

                Return moPosition.EntryDate


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "What Was The Average Entry Price Of The Given Position"
    ''' <summary>
    ''' if moPosition has closed positions, the average entry price of closed positions maybe better, as the properties read out here, are taken from 
    ''' the AggregateInstrument
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("EntryPrice", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property EntryPrice() As Single
        Get
            ' Returns moPosition.EntryPrice as read, with 0.0 from either guard and 0 after a
            ' caught exception.
            Dim strNativeExceptionInfo As String = String.Empty

            Try
                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                Return moPosition.EntryPrice


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region


#Region "What Was The FROM DATE Of The Closed Position(s) In A Given Symbol"
    ''' <summary>
    ''' if moPosition has closed positions, the RANGE of closed positions maybe better, as the properties read out here, are taken from 
    ''' the AggregateInstrument
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("ExitDate", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property ExitDate() As DateTime
        Get
            ' Returns moPosition.ExitDate. The fallback values are the same as EntryDate's: 1
            ' January 1970 from the guards and DateTime.MinValue after a caught exception.
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return #1/1/1970#
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return #1/1/1970#
                End If

                Return moPosition.ExitDate


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region


#Region "What Was The HIGHEST Exit Price Of The Closed Position(s) In A Given Symbol"
    ''' <summary>
    ''' if moPosition has closed positions, the HIGHEST ExitPrice of closed positions maybe better, as the properties read out here, are taken from 
    ''' the AggregateInstrument
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("ExitPrice", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property ExitPrice() As Single
        Get
            ' Returns moPosition.ExitPrice directly, with 0.0 as the fallback value.
            Dim strNativeExceptionInfo As String = String.Empty

            Try


                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                Return moPosition.ExitPrice


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "What Was The Last Currency Of The Given Symbol"
    ''' <summary>
    ''' Returns moPosition.LastPrice unchanged. Guard failures return 0.0, which a caller cannot
    ''' tell from a real zero price.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("LastPrice", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property LastPrice() As Single
        Get
            Dim strNativeExceptionInfo As String = String.Empty

            Try

                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                Return moPosition.LastPrice

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "What Was The Realized Profit Of The Given Position So Far"
    ''' <summary>
    ''' The public name differs from the source member: this returns moPosition.RealizedPL.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("RealizedProfit", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property RealizedProfit() As Single
        Get
            Dim strNativeExceptionInfo As String = String.Empty

            Try

                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                ' Passed through as read, so its sign is whatever RealizedPL holds; no Math.Abs is
                ' applied, unlike Shares.
                Return moPosition.RealizedPL

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "What Was The Current UnRealized Profit Of The Given Position So Far"
    ''' <summary>
    ''' The public name differs from the source member: this returns moPosition.CurrentPL.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("UnRealizedProfit", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property UnRealizedProfit() As Single
        Get
            Dim strNativeExceptionInfo As String = String.Empty

            Try

                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                ' Read at the moment of the call; because nothing is cached, two reads can differ
                ' if the IPosition's value changes in between.
                Return moPosition.CurrentPL


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region

#Region "What Was The Commission of The Given Position So Far"
    ''' <summary>
    ''' Returns moPosition.CurrentCommission after the same guards, with 0.0 as the fallback value.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("CurrentCommission", , _CATEGORY, , , , Editor.CProperty.enuLongsShorts.MediumDescription, _NAMESPACE)> _
    Public ReadOnly Property CurrentCommission() As Single
        Get
            Dim strNativeExceptionInfo As String = String.Empty

            Try

                If OTStarted() = False Then
                    Call _LogActionOP(TL("Cannot use PositionObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                If moPosition Is Nothing Then
                    Call _LogActionOP(TL("Empty position object"), _CMisc.enuLogImportance.enuCritical)
                    Return 0.0
                End If

                Return moPosition.CurrentCommission

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
            End Try

        End Get
    End Property
#End Region


    ''' <summary>
    ''' Builds its text from the public properties rather than from moPosition, so each value goes
    ''' through that property's own guards and fallbacks.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function _Dump() As String
        ' Kept separate from the properties' own variables; it only holds native details for an
        ' exception raised while building the string itself.
        Dim strNativeExceptionInfo As String = String.Empty
        Dim strReturn As String
        Try


            ' The field order is fixed: Symbol, Country, Exchange, Shares, IsLong, IsShort,
            ' EntryDate, EntryPrice, ExitDate, ExitPrice, LastPrice, RealizedProfit,
            ' UnRealizedProfit, CurrentCommission. When OTStarted fails, each of these 14 reads
            ' logs its own critical message, so one dump writes 14 log entries. The & operator
            ' converts each value with the current culture's formatting.
            strReturn = Symbol & ", " & Country & ", " & Exchange & ", " & Shares & ", " & IsLong & ", " & IsShort & ", " & EntryDate & ", " & _
                        EntryPrice & ", " & ExitDate & ", " & ExitPrice & ", " & LastPrice & ", " & RealizedProfit & ", " & UnRealizedProfit & ", " & CurrentCommission


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeExceptionInfo)
            ' If this catch runs, strReturn was never assigned, so the Return below gives Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeExceptionInfo, False)
        End Try

        ' Returns the comma-separated line, or Nothing when the catch above ran.
        Return strReturn

    End Function

#End Region

    ''' <summary>
    ''' Stores the reference exactly as given, including Nothing. No check is made here, and a
    ''' missing position is reported only when a property is read.
    ''' </summary>
    Public Sub New(ByVal oPosition As IPosition)
        moPosition = oPosition
    End Sub

End Class
