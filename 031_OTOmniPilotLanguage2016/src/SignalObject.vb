' Holds one snapshot of a strategy signal: the strategy and profile names, the bar periodicity and
' compression, and the current and previous signal and adv values. All state is set once in the
' constructor and exposed only through read-only properties. Each getter uses the same filtered
' Try that logs a failure and returns the type's default. TimeFrame is the only derived value: it
' asks OTUtility2016.CProfile for a period object built from the stored periodicity and
' compression and returns that object's text description.
Imports DrasaDex
Imports Editor

''' <summary>
''' Instances never change after construction, because no property has a setter and nothing but New
''' writes the fields.
''' </summary>
Public Class SignalObject

#Region "Local Variables"

    ' Description properties
    Private msStrategy As String
    ''' <summary>
    ''' Returned unchanged by Profile; it plays no part in TimeFrame, which uses only periodicity
    ''' and compression.
    ''' </summary>
    Private msProfile As String
    ''' <summary>
    ''' Kept as the enum so it can go to CProfile.GetPeriod unconverted; exposed both typed
    ''' (_Periodicity) and as an Integer (Periodicity).
    ''' </summary>
    Private mnPeriodicity As enuPeriodicity
    ''' <summary>
    ''' Stored as Integer but narrowed with CShort in TimeFrame, so only values from -32768 to 32767
    ''' yield a description.
    ''' </summary>
    Private mnCompression As Integer

    ' Signal history (for delta checks)
    Private mnPreviousAdv As Integer
    ''' <summary>
    ''' No code in this class compares previous and current values; any delta check is up to the
    ''' caller reading both.
    ''' </summary>
    Private mnPreviousSignal As Integer

    ' Current adv/signal
    Private mnCurrentSignal As Integer
    ''' <summary>
    ''' Set from the sixth constructor argument, not the fourth; see the parameter order in New.
    ''' </summary>
    Private mnCurrentAdv As Integer

#End Region

#Region "Public Constants"

    ''' <summary>
    ''' Used as the category argument in every CProperty attribute below; the underscore prefix
    ''' makes it non-CLS-compliant.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Const _CATEGORY As String = "Signal Object"
    ''' <summary>
    ''' Passed as the last argument of each CProperty attribute, alongside the property name.
    ''' </summary>
    Private Const _NAMESPACE As String = "oSignal"

#End Region

#Region "Friend Wrappers"

#End Region

#Region "Routines/Functions"

#End Region

#Region "Properties"

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("Strategy", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property Strategy() As String
        Get
            Const sPROCEDURE As String = "PropGet Strategy"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
            '! ProcName "Strategy"
            Dim sNativeExceptionInfo As String = String.Empty

            ' If FilterNativeException accepts an exception, LogError records it and the getter
            ' falls through, returning Nothing; if the filter rejects it, the exception
            ' propagates.
            Try

                Return msStrategy

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("Profile", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property Profile() As String
        Get
            Const sPROCEDURE As String = "PropGet Profile"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
            '! ProcName "Profile"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                Return msProfile

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("PreviousSignal", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property PreviousSignal() As Integer
        Get
            Const sPROCEDURE As String = "PropGet PreviousSignal"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
            '! ProcName "PreviousSignal"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                ' Returns the value given as nPreviousSignal in New, the seventh constructor
                ' argument.
                Return mnPreviousSignal

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("PreviousAdv", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property PreviousAdv() As Integer
        Get
            Const sPROCEDURE As String = "PropGet PreviousAdv"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
            '! ProcName "PreviousAdv"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                ' Returns the value given as nPreviousAdv in New, the last constructor argument.
                Return mnPreviousAdv

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("CurrentSignal", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property CurrentSignal() As Integer
        Get
            Const sPROCEDURE As String = "PropGet CurrentSignal"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
            '! ProcName "CurrentSignal"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                ' Returns the value given as nCurrentSignal in New, the fifth constructor
                ' argument.
                Return mnCurrentSignal

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("CurrentAdv", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property CurrentAdv() As Integer
        Get
            Const sPROCEDURE As String = "PropGet CurrentAdv"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
            '! ProcName "CurrentAdv"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                ' On a logged failure this getter, like the other Integer ones, returns 0, which
                ' callers cannot tell apart from a genuine zero value.
                Return mnCurrentAdv

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TimeFrame", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property TimeFrame() As String
        Get
            Const sPROCEDURE As String = "PropGet TimeFrame"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
            '! ProcName "TimeFrame"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                Dim oPeriod As OTUtility2016.CPeriod

                ' Getting profile horizon/periodicity
                oPeriod = OTUtility2016.CProfile.GetPeriod(mnPeriodicity, CShort(mnCompression))
                ' An empty string here means CProfile found no period for this periodicity and
                ' compression.
                If oPeriod Is Nothing Then Return ""
                ' The returned text comes entirely from the CPeriod object; this class builds no
                ' wording of its own.
                Return oPeriod.DescriptionTL

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Returns the enum-typed periodicity and, unlike the other properties, carries no Editor
    ''' attributes.
    ''' </summary>
    <CLSCompliant(False)> _
    Public ReadOnly Property _Periodicity() As enuPeriodicity
        Get
            Const sPROCEDURE As String = "PropGet _Periodicity"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "_Periodicity"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                Return mnPeriodicity

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("Periodicity", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property Periodicity() As Integer
        Get
            Const sPROCEDURE As String = "PropGet Periodicity"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "Periodicity"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                ' Returns the same field as _Periodicity, converted to Integer by the return type.
                Return mnPeriodicity

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("Compression", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.eShort, _NAMESPACE)> _
    Public ReadOnly Property Compression() As Integer
        Get
            Const sPROCEDURE As String = "PropGet Compression"
            'SERVICE:COT9000
            '! JobName "OTOmniPilotLanguage_Service"
        '! ProcName "Compression"
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                ' Returns the unnarrowed Integer, so it can report a value for which TimeFrame
                ' yields no description.
                Return mnCompression

            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

                Call LogError(ex, Err().Number, Err().Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get
    End Property

#End Region

    ''' <summary>
    ''' Argument order is strategy, profile, periodicity, compression, then current signal, current
    ''' adv, previous signal, previous adv; callers must pass current values before previous ones
    ''' even though the fields are declared the other way round.
    ''' </summary>
    Public Sub New(ByVal sStrategy As String, ByVal sProfile As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Integer, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Integer, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Integer)
        ' No validation: Nothing names and out-of-range periodicity or compression are stored as
        ' given, and only show up later through TimeFrame.
        msStrategy = sStrategy : msProfile = sProfile : mnPeriodicity = nPeriodicity : mnCompression = nCompression
        ' For New("S", "P", p, 5, 1, 10, -1, 8), CurrentSignal is 1, CurrentAdv 10, PreviousSignal
        ' -1 and PreviousAdv 8.
        mnCurrentSignal = nCurrentSignal : mnCurrentAdv = nCurrentAdv : mnPreviousSignal = nPreviousSignal : mnPreviousAdv = nPreviousAdv
    End Sub

End Class
