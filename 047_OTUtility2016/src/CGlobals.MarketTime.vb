' Works out which date and time the program should treat as "now", and whether the last bar of
' data may be used. Both answers depend on a testing environment that GetTestingEnvironment
' derives from lab mode, the global mode and the loaded profile, so a new environment value has to
' be handled in OT_Now and in UseLastBarOfData. Public members pass exceptions through
' FilterNativeException and only log them, so a failed call returns the type's default value. The
' main window is also exposed as an IWin32Window.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex

Partial Public Class CGlobals

    Public Function OT_Now() As System.DateTime

        ' Starts empty, goes to the filter, and its text is appended to the logged stack trace.
        Dim sEXPLICIT_CATCH As String = String.Empty
        Try

            Select Case GetTestingEnvironment()
                Case enuTestingEnvironment.enuTestingEnvironmentLab
                    OT_Now = goGlobals.LabMarketDate
                Case enuTestingEnvironment.enuTestingEnvironmentGame
                    OT_Now = goGlobals.GameMarketDate
                Case enuTestingEnvironment.enuTestingEnvironmentTestProfile
                    ' goProfile is not null-checked here because GetTestingEnvironment returns
                    ' TestProfile only when a profile is loaded.
                    OT_Now = goProfile.MarketDate
                Case enuTestingEnvironment.enuTestingEnvironmentDefault
                    If Not goProfile Is Nothing Then
                        If goProfile.FixedMarketDate Then
                            Dim dt As System.DateTime
                            dt = goProfile.MarketDate
                            ' A date with no time part, for example 00:00, becomes 23:59 on the
                            ' same day, so the whole day counts as elapsed. MakeTradeDate then
                            ' adjusts it using the default time period for the main periodicity
                            ' and compression.
                            If dt.TimeOfDay.Ticks = 0 Then
                                'Correct to end of day.
                                dt = dt.AddMinutes(1439) ' Adds 1 less than needed to make end of day (23 hrs and 59 minutes)
                            End If
                            OT_Now = CProfile.GetDefaultTP(goGlobals.MainPeriodicity, goGlobals.MainCompression).MakeTradeDate(dt)
                        Else
                            ' Profiles without a fixed date follow the system clock.
                            OT_Now = Now()
                        End If
                    Else
                        OT_Now = Now()
                    End If
                Case Else
                    OT_Now = Now()

            End Select

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sEXPLICIT_CATCH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEXPLICIT_CATCH, False)
        End Try

    End Function

    Public Property DotNetMainWindow() As System.Windows.Forms.IWin32Window
        Get
            Dim sEXPLICIT_CATCH As String = String.Empty
            Try

                ' Returns Nothing until the setter has been called.
                DotNetMainWindow = moDotNetMainWindow

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sEXPLICIT_CATCH)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEXPLICIT_CATCH, False)
            End Try

        End Get
        Set(ByVal value As System.Windows.Forms.IWin32Window)
            moDotNetMainWindow = value
        End Set
    End Property

    Public Function UseLastBarOfData() As Boolean
        Dim sEXPLICIT_CATCH As String = String.Empty
        Try

            ' Only the default environment, and any value this Select does not list, use the last
            ' bar. Lab, game and test-profile runs leave it out.
            Select Case GetTestingEnvironment()
                Case enuTestingEnvironment.enuTestingEnvironmentLab
                    UseLastBarOfData = False
                Case enuTestingEnvironment.enuTestingEnvironmentGame
                    'This may chenge in future due to problems with OT2
                    UseLastBarOfData = False
                Case enuTestingEnvironment.enuTestingEnvironmentTestProfile
                    UseLastBarOfData = False
                Case enuTestingEnvironment.enuTestingEnvironmentDefault
                    UseLastBarOfData = True
                Case Else
                    UseLastBarOfData = True

            End Select

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sEXPLICIT_CATCH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEXPLICIT_CATCH, False)
        End Try

    End Function

    Private Function GetTestingEnvironment() As CGlobals.enuTestingEnvironment
        ' Lab mode overrides the global mode. A test profile is recognised only in real or remote
        ' mode with a profile loaded. There is no handler here, so exceptions reach the callers'
        ' filters.
        If goGlobals.LabModeBegin Then
            GetTestingEnvironment = enuTestingEnvironment.enuTestingEnvironmentLab
        Else

            Select Case goGlobals.Mode
                Case enuMode.GAME_MODE
                    GetTestingEnvironment = enuTestingEnvironment.enuTestingEnvironmentGame
                Case enuMode.REAL_MODE, enuMode.REMOTE_MODE
                    If goProfile Is Nothing = False Then
                        If goProfile.ProfileMode = enuProfileMode.enuTest Then
                            GetTestingEnvironment = enuTestingEnvironment.enuTestingEnvironmentTestProfile
                        Else
                            GetTestingEnvironment = enuTestingEnvironment.enuTestingEnvironmentDefault
                        End If
                    Else
                        GetTestingEnvironment = enuTestingEnvironment.enuTestingEnvironmentDefault
                    End If
                Case Else
                    GetTestingEnvironment = enuTestingEnvironment.enuTestingEnvironmentDefault

            End Select
        End If

    End Function
End Class
