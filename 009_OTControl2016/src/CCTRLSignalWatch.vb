' Exposes the shared signal-watch object to COM clients by forwarding every call to the
' IOTSignalWatch instance held in DrasaDex.modMain.goOTSignalWatch, which is captured once when
' the wrapper is constructed. Public members run the forwarded call inside a Try whose Catch
' filter first passes the native exception pointers to FilterNativeException. When the filter
' accepts, the member logs the managed stack together with the native details and then returns its
' type's default value instead of throwing. Property setters and the privately implemented
' interface members forward with no trap at all. Dispose only drops this wrapper's reference and
' leaves the shared object untouched.
Imports DrasaDex

''' <summary>
''' The ProgId and the two GUIDs given to ComClass (class identifier and interface identifier) fix
''' how COM clients create and bind to this wrapper, so changing any of them breaks clients
''' registered against the old values.
''' </summary>
<System.Runtime.InteropServices.ProgId("OT2016.CCtrlSignalWatch")>
<ComClass("20A54545-6A32-4038-AE17-6782C88CE33C", "FD186EEF-2B8E-4EA7-AF38-B6C2AEE40773")>
Public Class CCTRLSignalWatch
    Implements IDisposable
    Implements IOTSignalWatch

#Region "Constructor / Destructor"
    ''' <summary>
    ''' The class holds no unmanaged resources of its own, so finalization only defers to the base
    ''' class, and Dispose suppresses it.
    ''' </summary>
    Protected _
    Overloads Sub Finalize()
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Releases only this wrapper's reference, so other users of goOTSignalWatch are not affected.
    ''' Every forwarding member dereferences moSignalWatch, so the wrapper must not be used after
    ''' this call.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        ' Starts empty and is handed to FilterNativeException inside the filter. Whatever text it
        ' holds afterwards is appended to the log entry.
        Dim sNETErrorInfo As String = String.Empty

        Try
            moSignalWatch = Nothing
            GC.SuppressFinalize(Me)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            ' Err.Number and Err.Description describe the caught exception because Visual Basic
            ' sets the Err object on entering a Catch block. The native details follow the managed
            ' stack trace after a blank line.
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try

    End Sub

#End Region

#Region "Implements"

    ''' <summary>
    ''' This is the single forwarding target for every member. It is assigned once in New, cleared
    ''' by Dispose and never replaced in between.
    ''' </summary>
    Private moSignalWatch As IOTSignalWatch

    Public Sub New()
        ' Reads the global once, at construction. goOTSignalWatch must therefore be set before any
        ' wrapper is created, and a later reassignment of the global is not seen by wrappers that
        ' already exist.
        moSignalWatch = DrasaDex.modMain.goOTSignalWatch
    End Sub

    ''' <summary>
    ''' A public overload that is not part of IOTSignalWatch. It forwards with bWait and bHidden
    ''' both False and discards the Boolean result, so a COM caller cannot tell whether the profile
    ''' opened. The interface's OpenProfile is served by OpenProfileBy below.
    ''' </summary>
    Sub OpenProfile(ByVal sProfileName As String)

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.OpenProfile(sProfileName, False, False)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' A trapped failure is only logged, so the caller sees a normal return whether or not the
    ''' profile actually closed.
    ''' </summary>
    Sub CloseProfile() Implements IOTSignalWatch.CloseProfile

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.CloseProfile()

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' All five arguments pass through unchanged with no validation here, so any out-of-range
    ''' compression or enum value is left to the shared object to accept or reject.
    ''' </summary>
    Sub AddSignalToChart(ByVal sSymbol As String, _
                         ByVal nPeriodicity As enuPeriodicity, _
                         ByVal nCompression As Short, _
                         ByVal dSigDate As Date, _
                         ByVal nSignal As enuSignals) Implements IOTSignalWatch.AddSignalToChart

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.AddSignalToChart(sSymbol, nPeriodicity, nCompression, dSigDate, nSignal)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    Function AddSymbol(ByVal sSymbol As String, _
                       ByVal sCountry As String, _
                       ByVal sExchange As String, _
                       ByVal nSymbolType As enuSymbolType) As Boolean Implements IOTSignalWatch.AddSymbol

        Dim sNETErrorInfo As String = String.Empty
        ' Starts False, so a trapped failure reports the symbol as not added, which looks the same
        ' as an add the shared object refused.
        Dim AddSymbol_ As Boolean = False
        Try
            AddSymbol_ = moSignalWatch.AddSymbol(sSymbol, sCountry, sExchange, nSymbolType)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
        Return AddSymbol_

    End Function

    Function MakeTradeDate(ByVal dDate As Date) As Date Implements IOTSignalWatch.MakeTradeDate

        Dim sNETErrorInfo As String = String.Empty
        ' Left unassigned, so after a trapped failure the function returns the Date default,
        ' 1/1/0001 00:00:00 (Date.MinValue). Callers can test for that value to detect the
        ' failure.
        Dim MakeTradeDate_ As Date
        Try
            MakeTradeDate_ = moSignalWatch.MakeTradeDate(dDate)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
        Return MakeTradeDate_

    End Function

    Function PrevTradeDate(ByVal dDate As Date) As Date Implements IOTSignalWatch.PrevTradeDate

        Dim sNETErrorInfo As String = String.Empty
        ' Uses the same fallback as MakeTradeDate: a trapped failure returns Date.MinValue rather
        ' than a trading date.
        Dim PrevTradeDate_ As Date
        Try
            PrevTradeDate_ = moSignalWatch.PrevTradeDate(dDate)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
        Return PrevTradeDate_

    End Function

    Function NextTradeDate(ByVal dCurrentDate As Date) As Date Implements IOTSignalWatch.NextTradeDate

        Dim sNETErrorInfo As String = String.Empty
        ' A trapped failure also yields Date.MinValue here, which comes before any real current
        ' date passed in.
        Dim NextTradeDate_ As Date
        Try
            NextTradeDate_ = moSignalWatch.NextTradeDate(dCurrentDate)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
        Return NextTradeDate_

    End Function

    Sub CloseCharts() Implements IOTSignalWatch.CloseCharts

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.CloseCharts()

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' asProfiles is received ByRef and passed on ByRef, so any change the shared object makes to
    ''' the array reaches the COM caller. nNumProfiles is forwarded separately and is not checked
    ''' against the array length here.
    ''' </summary>
    Sub DisableFLFilter(ByVal nNumProfiles As Integer, ByRef asProfiles() As String) Implements IOTSignalWatch.DisableFLFilter

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.DisableFLFilter(nNumProfiles, asProfiles)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors DisableFLFilter, forwarding the same count and the same by-reference array.
    ''' </summary>
    Sub EnableFLFilter(ByVal nNumProfiles As Integer, ByRef asProfiles() As String) Implements IOTSignalWatch.EnableFLFilter

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.EnableFLFilter(nNumProfiles, asProfiles)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    Function GetRTField(ByVal sSymbol As String, ByVal nFieldID As enuField) As String Implements IOTSignalWatch.GetRTField

        Dim sNETErrorInfo As String = String.Empty
        ' Starts as Nothing, so a trapped failure returns Nothing rather than text. Callers must
        ' allow for Nothing as well as for an empty string.
        Dim GetRTField_ As String = Nothing
        Try
            GetRTField_ = moSignalWatch.GetRTField(sSymbol, nFieldID)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
        Return GetRTField_

    End Function

    ''' <summary>
    ''' The Periodicity and Compression properties below read from the same shared object, so they
    ''' reflect whatever that object stores after this call.
    ''' </summary>
    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, _
                               ByVal nCompression As Short) Implements IOTSignalWatch.PeriodicityCompression

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.PeriodicityCompression(nPeriodicity, nCompression)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Both flags are forwarded as given. How they combine for a symbol missing from the profile is
    ''' decided by the shared object, not here.
    ''' </summary>
    Sub ReplaceChart(ByVal sSymbol As String, _
                     ByVal bRequireInProfile As Boolean, _
                     ByVal bAddIfNotInProfile As Boolean) Implements IOTSignalWatch.ReplaceChart

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.ReplaceChart(sSymbol, bRequireInProfile, bAddIfNotInProfile)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' The profile array stays ByRef end to end, as in the FL filter methods. The four nested
    ''' IOTSignalWatch.enuCheckState values pass through unchanged.
    ''' </summary>
    Sub RunAutoMode(ByVal nNumProfiles As Integer, _
                    ByRef asProfiles() As String, _
                    ByVal nCollectData As IOTSignalWatch.enuCheckState, _
                    ByVal nUpdatePortfolio As IOTSignalWatch.enuCheckState, _
                    ByVal nAnalyze As IOTSignalWatch.enuCheckState, _
                    ByVal nOptionAsNeeded As IOTSignalWatch.enuCheckState) Implements IOTSignalWatch.RunAutoMode

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.RunAutoMode(nNumProfiles, asProfiles, nCollectData, nUpdatePortfolio, nAnalyze, nOptionAsNeeded)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' The credentials are forwarded as given. The log entry written on failure holds only the
    ''' exception details and stacks, not these arguments.
    ''' </summary>
    Sub SetDataService(ByVal sServiceID As String, _
                       ByVal sUserName As String, _
                       ByVal sPassword As String, _
                       ByVal bEndOfDay As Boolean, _
                       ByVal bIntraday As Boolean, _
                       ByVal bRealtime As Boolean, _
                       ByVal nTab As Short) Implements IOTSignalWatch.SetDataService

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.SetDataService(sServiceID, sUserName, sPassword, bEndOfDay, bIntraday, bRealtime, nTab)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Width, height and font size are forwarded without range checks here.
    ''' </summary>
    Sub SetupChart(ByVal sFont As String, _
                   ByVal fFontSize As Single, _
                   ByVal nChartType As enuChartType, _
                   ByVal nColorScheme As enuChartColorScheme, _
                   ByVal lWidth As Integer, _
                   ByVal lHeight As Integer) Implements IOTSignalWatch.SetupChart

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.SetupChart(sFont, fFontSize, nChartType, nColorScheme, lWidth, lHeight)

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' This acts on the shared instance, so it affects every wrapper built from the same global,
    ''' not just this one.
    ''' </summary>
    Sub CloseOT() Implements IOTSignalWatch.CloseOT

        Dim sNETErrorInfo As String = String.Empty
        Try
            moSignalWatch.CloseOT()

        Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Not part of IOTSignalWatch. The handle is taken from the window-info object that
    ''' MainChartDetails fills by reference.
    ''' </summary>
    ReadOnly Property ActiveChartHandle() As Integer

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                ' Starts as Nothing. If MainChartDetails leaves it unset, the getter falls through
                ' and returns 0, the Integer default, and a trapped exception also yields 0.
                Dim oWindowInfo As IWindowInfo = Nothing
                moSignalWatch.MainChartDetails(oWindowInfo)
                If oWindowInfo IsNot Nothing Then
                    ActiveChartHandle = oWindowInfo.Handle
                    ' Exit Property returns the value just assigned to the property name and skips
                    ' the fall-through default.
                    Exit Property
                End If

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The getter logs and returns 0 on a trapped failure.
    ''' </summary>
    Property ChartBars() As Short Implements IOTSignalWatch.ChartBars

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                ChartBars = moSignalWatch.ChartBars

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get

        Set(ByVal bars As Short)
            ' Setters in this class forward without the Try and filter, so a failure while setting
            ' reaches the COM caller as an exception.
            moSignalWatch.ChartBars = bars
        End Set
    End Property

    ''' <summary>
    ''' A trapped getter failure returns Date.MinValue. The setter forwards untrapped.
    ''' </summary>
    Property ChartDate() As Date Implements IOTSignalWatch.ChartDate

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                ChartDate = moSignalWatch.ChartDate

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get

        Set(ByVal NewChartDate As Date)
            moSignalWatch.ChartDate = NewChartDate
        End Set
    End Property

    ''' <summary>
    ''' Read-only here, because compression is changed through PeriodicityCompression. A trapped
    ''' failure returns 0.
    ''' </summary>
    ReadOnly Property Compression() As Short Implements IOTSignalWatch.Compression

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                Compression = moSignalWatch.Compression

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A trapped getter failure reports False, which looks the same as the list being hidden.
    ''' </summary>
    Property FLVisible() As Boolean Implements IOTSignalWatch.FLVisible

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                FLVisible = moSignalWatch.FLVisible

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            moSignalWatch.FLVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Object so that any field type passes through, selected by a field name string rather
    ''' than the enuField used by GetRTField. A trapped failure returns Nothing.
    ''' </summary>
    ReadOnly Property GetField(ByVal sSymbol As String, _
                               ByVal sField As String) As Object Implements IOTSignalWatch.GetField

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                GetField = moSignalWatch.GetField(sSymbol, sField)

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' A parameterised property: the same three keys select the entry for both get and set. A
    ''' trapped get returns Nothing.
    ''' </summary>
    Property IniFile(ByVal sFile As String, _
                     ByVal sSection As String, _
                     ByVal sItem As String) As String Implements IOTSignalWatch.IniFile

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                IniFile = moSignalWatch.IniFile(sFile, sSection, sItem)

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
        Set(ByVal sValue As String)
            ' Writes through the shared object's parameterised IniFile property with no exception
            ' trapping.
            moSignalWatch.IniFile(sFile, sSection, sItem) = sValue
        End Set
    End Property

    ''' <summary>
    ''' A trapped failure returns Date.MinValue, which callers can tell apart from a real last date.
    ''' </summary>
    ReadOnly Property LastDPDate(ByVal sSymbol As String, _
                                 ByVal nPeriodicity As enuPeriodicity, _
                                 ByVal nCompression As Short) As Date Implements IOTSignalWatch.LastDPDate

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                LastDPDate = moSignalWatch.LastDPDate(sSymbol, nPeriodicity, nCompression)

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A trapped getter failure returns the enuMode member whose value is 0. The setter forwards
    ''' untrapped.
    ''' </summary>
    Property Mode() As enuMode Implements IOTSignalWatch.Mode

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                Mode = moSignalWatch.Mode

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
        Set(ByVal value As enuMode)
            moSignalWatch.Mode = value
        End Set
    End Property

    ''' <summary>
    ''' A trapped failure returns the enuPeriodicity member whose value is 0.
    ''' </summary>
    ReadOnly Property Periodicity() As enuPeriodicity Implements IOTSignalWatch.Periodicity

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                Periodicity = moSignalWatch.Periodicity

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A trapped failure returns Date.MinValue.
    ''' </summary>
    ReadOnly Property ProfileDate() As Date Implements IOTSignalWatch.ProfileDate

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                ProfileDate = moSignalWatch.ProfileDate

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A trapped failure returns False, which callers cannot distinguish from a symbol that is
    ''' absent.
    ''' </summary>
    ReadOnly Property SymbolExists(ByVal sSymbol As String) As Boolean Implements IOTSignalWatch.SymbolExists

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                SymbolExists = moSignalWatch.SymbolExists(sSymbol)

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A trapped failure returns Nothing rather than a path.
    ''' </summary>
    ReadOnly Property AppPath() As String Implements IOTSignalWatch.AppPath

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                AppPath = moSignalWatch.AppPath

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A trapped failure returns 0.
    ''' </summary>
    ReadOnly Property Version() As Short Implements IOTSignalWatch.Version

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                Version = moSignalWatch.Version

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A trapped failure reports False, the same as not initialised.
    ''' </summary>
    ReadOnly Property Initialized() As Boolean Implements IOTSignalWatch.Initialized

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                Initialized = moSignalWatch.Initialized

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A trapped failure returns 0, the same as an empty command queue.
    ''' </summary>
    ReadOnly Property CommandCount() As Integer Implements IOTSignalWatch.CommandCount

        Get
            Dim sNETErrorInfo As String = String.Empty
            Try
                CommandCount = moSignalWatch.CommandCount

            Catch e As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNETErrorInfo)
                LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNETErrorInfo, False)
            End Try
        End Get
    End Property

#End Region

    ''' <summary>
    ''' These Private members implement the remaining interface members and forward directly with no
    ''' Try or filter, so exceptions propagate. Unlike the public OpenProfile, this one lets the
    ''' caller choose bWait and bHidden and returns the shared object's result.
    ''' </summary>
    Private Function OpenProfileBy(ByVal sProfileName As String, ByVal bWait As Boolean, ByVal bHidden As Boolean) As Boolean Implements IOTSignalWatch.OpenProfile
        Return moSignalWatch.OpenProfile(sProfileName, bWait, bHidden)
    End Function
    ''' <summary>
    ''' Read straight from the shared object. An exception is not logged and goes to the caller.
    ''' </summary>
    Private ReadOnly Property FLList() As String Implements IOTSignalWatch.FLList
        Get
            Return moSignalWatch.FLList
        End Get
    End Property
    ''' <summary>
    ''' Pairs with CancelProcess below. Both read or act on the same shared instance.
    ''' </summary>
    Private ReadOnly Property ProcessIsCancellable() As Boolean Implements IOTSignalWatch.ProcessIsCancellable
        Get
            Return moSignalWatch.ProcessIsCancellable
        End Get
    End Property
    ''' <summary>
    ''' Returns whatever array the shared object gives for the named profile, with no handling of
    ''' failure here.
    ''' </summary>
    Private Function GetProfileLists(ByVal sProfileName As String) As String() Implements IOTSignalWatch.GetProfileLists
        Return moSignalWatch.GetProfileLists(sProfileName)
    End Function
    ''' <summary>
    ''' tSettings is received ByRef and passed on ByRef, so the shared object fills the caller's
    ''' structure directly.
    ''' </summary>
    Private Sub GetAnalyzeSettings(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tSettings As TypeAnalyzeSettings) Implements IOTSignalWatch.GetAnalyzeSettings
        moSignalWatch.GetAnalyzeSettings(nPeriodicity, nCompression, tSettings)
    End Sub
    ''' <summary>
    ''' The trade-period object is handed over unchanged, and the date comes back exactly as the
    ''' shared object computes it.
    ''' </summary>
    Private Function GetMarketDate(ByVal oTradePeriod As INSTradePeriodPC) As Date Implements IOTSignalWatch.GetMarketDate
        Return moSignalWatch.GetMarketDate(oTradePeriod)
    End Function
    ''' <summary>
    ''' The ActiveChartHandle getter uses this same call, but there it is wrapped in the filter.
    ''' Here exceptions reach the caller.
    ''' </summary>
    Private Sub MainChartDetails(ByRef oWindowInfo As IWindowInfo) Implements IOTSignalWatch.MainChartDetails
        moSignalWatch.MainChartDetails(oWindowInfo)
    End Sub
    ''' <summary>
    ''' Fills the caller's window-info reference for the main window, just as MainChartDetails does
    ''' for the chart.
    ''' </summary>
    Private Sub MainWindowDetails(ByRef oWindowInfo As IWindowInfo) Implements IOTSignalWatch.MainWindowDetails
        moSignalWatch.MainWindowDetails(oWindowInfo)
    End Sub
    ''' <summary>
    ''' No ProcessIsCancellable check is made before forwarding the cancel.
    ''' </summary>
    Private Sub CancelProcess() Implements IOTSignalWatch.CancelProcess
        moSignalWatch.CancelProcess()
    End Sub
    ''' <summary>
    ''' The subscription is registered on the shared instance, and Dispose only clears the local
    ''' reference, so the subscription outlasts this wrapper.
    ''' </summary>
    Private Sub SubscribeAnalyzeNotification(ByVal oNotify As INSAnalyzeNotify, ByVal sName As String) Implements IOTSignalWatch.SubscribeAnalyzeNotification
        moSignalWatch.SubscribeAnalyzeNotification(oNotify, sName)
    End Sub

End Class
