' Wraps one IAlert so script code can read its settings and results through read-only properties,
' each tagged with the same category and namespace so the language editor can list them. The
' constructor stores the alert, and every getter reads through it. Most properties copy one alert
' field. IsNewSignalAlert, IsRegularAlert, IsUpperLimit, IsLowerLimit and TimeFrame derive their
' values. Each getter wraps its read in a Try whose Catch uses FilterNativeException as a filter
' and logs through LogError. When that Catch runs, the getter returns its type's default value.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports Microsoft.Win32
Imports DrasaDex
Imports OTUtility2016
Imports System.Runtime.InteropServices

Public Class AlertObject

    ''' <summary>
    ''' Every CProperty attribute in the class passes this string as its category. The leading
    ''' underscore makes the name non-CLS-compliant, which the attribute marks.
    ''' </summary>
    <CLSCompliant(False)> Public Const _CATEGORY As String = "Alert Object"
    ''' <summary>
    ''' Passed as the last CProperty argument of every property, so all of them share this one
    ''' namespace.
    ''' </summary>
    Const _NAMESPACE As String = "oAlert"

    ''' <summary>
    ''' The only state in the class. It is set once in New and never reassigned. If it is Nothing,
    ''' every getter throws inside its own Try.
    ''' </summary>
    Private moAlert As IAlert

    ' Relevant difference methods
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("IsTrendLineAlert", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property IsTrendLineAlert() As Boolean

        Get

            ' Handed to FilterNativeException while the Catch filter runs. Its text is appended
            ' after the stack trace in the logged message.
            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' Assigning to the property name sets the return value. If the read throws and the
                ' Catch handles it, control falls past End Try and the getter returns False.
                IsTrendLineAlert = moAlert.Trendline
                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("IsNewSignalAlert", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property IsNewSignalAlert() As Boolean

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' The result is True when RTField equals either value of
                ' enuSignalChangeAlertField, and False for any other alert type. Or evaluates both
                ' comparisons, which only costs a second read.
                IsNewSignalAlert = moAlert.RTField = enuSignalChangeAlertField.enuSignal _
                          Or moAlert.RTField = enuSignalChangeAlertField.enuAdvice

                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("IsRegularAlert", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property IsRegularAlert() As Boolean

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' This calls the two getters above, so it reads the alert twice more. Each of
                ' those has its own handler, so a failure inside one returns False there and can
                ' make this result True. For example, Trendline False with an RTField of neither
                ' signal type gives True. An alert that is both kinds gives False.
                IsRegularAlert = Not IsTrendLineAlert And Not IsNewSignalAlert

                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("TimeFrame", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property TimeFrame() As String

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                Dim period As CPeriod
                ' The periodicity and the compression together select the CPeriod. If GetPeriod
                ' returns Nothing, reading Description throws. When the filter lets the Catch run,
                ' TimeFrame then returns Nothing.
                period = CProfile.GetPeriod(moAlert.Periodicity, moAlert.Compression)

                TimeFrame = period.Description
                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property


    <Editor.CProperty("LimitValue", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE), _
    Editor.COTLanguageFunctions()> _
    Public ReadOnly Property LimitValue() As Single

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' The limit is returned as a Single. A handled failure returns 0, which callers
                ' cannot tell apart from a real limit of 0.
                LimitValue = moAlert.Limit
                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("HitValue", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property HitValue() As Single

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' The value at which the alert was hit. As with LimitValue, a handled failure
                ' returns 0.
                HitValue = moAlert.RTValueHit
                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property


    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("IsUpperLimit", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property IsUpperLimit() As Boolean

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' IsUpperLimit and IsLowerLimit come from the same DirectionBelow flag. So exactly
                ' one is True whenever the read succeeds, and both are False when it fails and is
                ' handled.
                IsUpperLimit = Not moAlert.DirectionBelow
                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("IsLowerLimit", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property IsLowerLimit() As Boolean

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                IsLowerLimit = moAlert.DirectionBelow
                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("DateCreated", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property DateCreated() As Date

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' A handled failure returns the Date default of 1/1/0001, so check for that value
                ' before comparing dates.
                DateCreated = moAlert.DateCreated
                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("DateHit", _
    "", _
    AlertObject._CATEGORY, _
    "", "", "", Editor.CProperty.enuLongsShorts.swShortOnly, _NAMESPACE)> _
    Public ReadOnly Property DateHit() As Date

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' Same pattern as DateCreated. A handled failure yields the Date default rather
                ' than a real hit time.
                DateHit = moAlert.DateHit
                Exit Property

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    ''' <summary>
    ''' Stores the reference as given, with no Nothing check. Any fault in the argument shows up
    ''' later inside the getters.
    ''' </summary>
    Public Sub New(ByVal oAlert As IAlert)
        moAlert = oAlert
    End Sub

End Class

' The alert fields of a new-signal alert (AlertObject.IsNewSignalAlert): the signal of the symbol or of any symbol.
Public Enum enuSignalChangeAlertField
    ''' <summary>
    ''' The members take their values from IAlertManager alert types, so IsNewSignalAlert can
    ''' compare the alert's RTField against them directly.
    ''' </summary>
    enuSignal = IAlertManager.enuAlertType.ALERT_NewSignal
    enuAdvice = IAlertManager.enuAlertType.ALERT_NewSignalAnySymbol
End Enum
