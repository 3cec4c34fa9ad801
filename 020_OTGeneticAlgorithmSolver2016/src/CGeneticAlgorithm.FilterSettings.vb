' Holds the filter settings for the genetic algorithm: thresholds such as rule number, minimum
' active genes, SNR, excursion, Wilder's risk, maximum bars in trade and uniqueness, each with a
' Boolean switch that turns it on or off. The automatic adjustment settings sit beside them. Each
' value is a plain property over a class field. Most getters wrap the read in a guard that passes
' native exception details to FilterNativeException and then logs through LogError. The nested
' TypeGALookup structure keeps a private, read-only copy of a similar set of thresholds and
' switches, and its getters use the same guard.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization
Imports DrasaDex

Partial Public Class CGeneticAlgorithm
    '------------------------------------------------------------------------
    Implements ISerializable
    '------------------------------------------------------------------------
    '

    '----------------------------------------------------------------------------

    Public Property FilterRuleNumber() As Integer
        Get
            ' Starts empty and is handed to FilterNativeException in the When clause below. The
            ' Catch block adds whatever text it holds at that point to the logged message, after
            ' the "NATIVE EXCEPTION INFO/STACK:" header.
            Dim sLastStackTrace As String = String.Empty

            ' The getter body is only a field read, so the Try exists for the shared logging
            ' pattern and not for any real work inside it.
            Try
                FilterRuleNumber = mnFilterRuleNumber
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                ' The When clause runs FilterNativeException while the exception is still being
                ' dispatched, before the stack unwinds. That is why Marshal.GetExceptionPointers
                ' can still give it native data. If the filter returns False, this Catch is
                ' skipped and the exception leaves the getter unchanged. On entry to the Catch,
                ' the VB runtime fills Err from ex, so Err.Number and Err.Description describe the
                ' same exception.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                ' The exception is swallowed here. Because the assignment above never finished,
                ' the implicit return value keeps the Integer default, so a caller gets 0 and not
                ' an error.
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' Stored as given, with no range check: 0, negative numbers and duplicates of earlier
            ' values are all accepted.
            mnFilterRuleNumber = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterRuleNumberEnabled() As Boolean
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' The switch that goes with FilterRuleNumber. If the guard swallows an error, the
                ' getter returns False, which reads as "filter off".
                FilterRuleNumberEnabled = mbFilterRuleNumberEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Kept apart from the number, so turning the switch off leaves the stored rule number
            ' in place for when it is turned back on.
            mbFilterRuleNumberEnabled = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMinNumActiveGenes() As Integer
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Integer threshold for the active-gene filter. If an error is logged, the result
                ' falls back to 0.
                FilterMinNumActiveGenes = mnFilterMinNumActiveGenes
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' No lower bound is enforced here, so a caller can store values such as -1 or 0.
            mnFilterMinNumActiveGenes = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMinNumActiveGenesEnabled() As Boolean
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Paired with FilterMinNumActiveGenes. Each of these switches is a separate field,
                ' so any combination of filters can be on at once.
                FilterMinNumActiveGenesEnabled = mbFilterMinNumActiveGenesEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Only the flag changes. The threshold keeps whatever value was last written to it.
            mbFilterMinNumActiveGenesEnabled = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    ' SNR Filter
    Public Property FilterMinSNR() As Single
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Single-precision SNR threshold. A swallowed exception returns 0.0 here, because
                ' Exit Property leaves the Single default.
                FilterMinSNR = mfFilterMinSNR
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Single)
            ' Accepts any Single, including fractional values, negatives, NaN and infinities, with
            ' no rounding or clamping.
            mfFilterMinSNR = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    ' SNR Filter
    Public Property FilterMinSNREnabled() As Boolean
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' The on/off switch for the SNR threshold above, read under the same
                ' native-exception guard.
                FilterMinSNREnabled = mbFilterMinSNREnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Setting this to True has no effect on mfFilterMinSNR. Both properties must be set
            ' for the threshold to carry a chosen value.
            mbFilterMinSNREnabled = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMinExcursion() As Single
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Excursion threshold, stored as Single.
                FilterMinExcursion = mfFilterMinExcursion
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Single)
            ' Stored as is, so a value of 0.25 stays 0.25 with no scaling.
            mfFilterMinExcursion = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMinExcursionEnabled() As Boolean
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Switch paired with FilterMinExcursion. It falls back to False if the guard
                ' fires.
                FilterMinExcursionEnabled = mbFilterMinExcursionEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Independent of the excursion threshold, so the two can be written in either order.
            mbFilterMinExcursionEnabled = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMinWildersRisk() As Single
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Wilder's risk threshold. Like the other guarded getters, it returns 0 after a
                ' logged failure.
                FilterMinWildersRisk = mfFilterMinWildersRisk
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Single)
            ' No validation: the Single is copied straight into the field.
            mfFilterMinWildersRisk = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMinWildersRiskEnabled() As Boolean
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Switch for the Wilder's risk threshold, read under the same guard.
                FilterMinWildersRiskEnabled = mbFilterMinWildersRiskEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Writes only the Boolean. The risk value itself is left unchanged.
            mbFilterMinWildersRiskEnabled = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMaxBarsInTrade() As Single
        Get
            ' This getter has no Try/When guard, unlike its switch below, so any exception here
            ' goes straight to the caller without being logged. The bar count is a Single, so a
            ' value such as 12.5 is kept as written and not rounded to whole bars.
            FilterMaxBarsInTrade = mfFilterMaxBarsInTrade
        End Get
        Set(ByVal Value As Single)
            ' Stored with no rounding or range check.
            mfFilterMaxBarsInTrade = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMaxBarsInTradeEnabled() As Boolean
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Guarded read of the switch for FilterMaxBarsInTrade.
                FilterMaxBarsInTradeEnabled = mbFilterMaxBarsInTradeEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Only the flag is stored. The bar limit is untouched.
            mbFilterMaxBarsInTradeEnabled = Value
        End Set
    End Property

    ' Uniqueness Filter
    Public Property FilterMinUniqueness() As Single
        Get
            ' Unguarded read, like FilterMaxBarsInTrade: errors propagate and are not passed to
            ' LogError.
            FilterMinUniqueness = mfFilterMinUniqueness
        End Get
        Set(ByVal Value As Single)
            ' Any Single is accepted as the uniqueness threshold.
            mfFilterMinUniqueness = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property FilterMinUniquenessEnabled() As Boolean
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Switch for the uniqueness threshold above.
                FilterMinUniquenessEnabled = mbFilterMinUniquenessEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Independent of mfFilterMinUniqueness.
            mbFilterMinUniquenessEnabled = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    ' DesiredSignals
    Public Property DesiredSignals() As Single
        Get
            ' Unguarded getter. DesiredSignals is a Single and has no paired Boolean switch in
            ' this group.
            DesiredSignals = mfDesiredSignals
        End Get
        Set(ByVal Value As Single)
            ' Stored as is, with no rounding to a whole number of signals.
            mfDesiredSignals = Value
        End Set
    End Property

    '----------------------------------------------------------------------------

    Public Property AutomaticAdjustment() As Boolean
        Get
            Dim sLastStackTrace As String = String.Empty

            Try
                ' Guarded read of the automatic adjustment switch. It returns False if the guard
                ' logs an error.
                AutomaticAdjustment = mbAutomaticAdjustment
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                Exit Property
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Stored apart from AutomaticMetric, so the chosen metric survives while adjustment is
            ' turned off.
            mbAutomaticAdjustment = Value
        End Set
    End Property

    '---------------------------------------------------------------------------------------
    Public Property AutomaticMetric() As enuGALookupType
        '---------------------------------------------------------------------------------------
        Get
            ' Unguarded read of the enuGALookupType value.
            AutomaticMetric = mnAutomaticMetric
        End Get
        Set(ByVal Value As enuGALookupType)
            ' Any enuGALookupType value is accepted, including numbers outside the named members,
            ' since VB does not check enum ranges on assignment.
            mnAutomaticMetric = Value
        End Set
    End Property

    '------------------------------------------------------------------------
    Partial Public Structure TypeGALookup
        '------------------------------------------------------------------------
        Private bMinAPR As Boolean
        ''' <summary>
        ''' Fields come in pairs: a Boolean switch and a Single or Integer threshold. bMinAPR pairs
        ''' with fMinAPR, bMinHits with nMinHits, and so on. Because they are Private and the
        ''' properties below are read-only, only code inside TypeGALookup can assign them. In a
        ''' default instance every switch is False, every threshold is 0, and nAutomaticMetric holds
        ''' the enum's zero value.
        ''' </summary>
        Private fMinAPR As Single
        Private bMinPPT As Boolean
        Private fMinPPT As Single
        Private bMinHitRate As Boolean
        Private fMinHitRate As Single
        Private bMinHits As Boolean
        ''' <summary>
        ''' Hit count kept as Integer, while most other thresholds are Single.
        ''' </summary>
        Private nMinHits As Integer
        Private bMaxDeviation As Boolean
        Private fMaxDeviation As Single
        Private bMinSNR As Boolean
        Private fMinSNR As Single
        Private bMinWildersRisk As Boolean
        Private fMinWildersRisk As Single
        Private bMinExcursion As Boolean
        Private fMinExcursion As Single
        Private bMaxBarsInTrade As Boolean
        Private fMaxBarsInTrade As Single
        Private bMinNumActiveGenes As Boolean
        ''' <summary>
        ''' Integer, matching the class-level FilterMinNumActiveGenes property.
        ''' </summary>
        Private nMinNumActiveGenes As Integer
        Private bMinUniqueness As Boolean
        Private fMinUniqueness As Single
        ''' <summary>
        ''' The structure also carries the automatic adjustment switch and metric, mirroring the
        ''' class properties of the same names.
        ''' </summary>
        Private bAutomaticAdjustment As Boolean
        Private nAutomaticMetric As enuGALookupType
        ''' <summary>
        ''' Counterpart of the class-level DesiredSignals, also a Single.
        ''' </summary>
        Private fDesiredSignals As Single

        ' PPT Filter
        Public ReadOnly Property MinPPT() As Single
            Get
                ' Because TypeGALookup is a value type, a caller reading this from a copy sees the
                ' copy's fields, not those of the instance it was copied from.
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Calls from this structure to FilterNativeException and LogError work without
                    ' a CGeneticAlgorithm instance, so both must be Shared or module-level
                    ' members.
                    MinPPT = fMinPPT
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    ' After a logged failure, the default 0.0 is returned as the PPT threshold.
                    Exit Property
                End Try
            End Get
        End Property

        ' APR Filter
        Public ReadOnly Property MinAPR() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Same guarded read pattern as MinPPT, returning fMinAPR.
                    MinAPR = fMinAPR
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        Public ReadOnly Property MinHits() As Integer
            Get
                ' Local buffer for native stack text, filled by the filter call below.
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Returns the Integer hit threshold, or 0 if the guard logs an exception.
                    MinHits = nMinHits
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        ' Uniqueness Filter
        Public ReadOnly Property MinUniqueness() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Structure-side copy of the uniqueness threshold. Here it is read under the
                    ' guard, unlike the unguarded class-level FilterMinUniqueness getter.
                    MinUniqueness = fMinUniqueness
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        ' MinHitRate Filter
        Public ReadOnly Property MinHitRate() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Returns the hit-rate threshold stored in fMinHitRate.
                    MinHitRate = fMinHitRate
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        ' MaxDeviation Filter
        Public ReadOnly Property MaxDeviation() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' The only maximum-deviation value in this document. This part of the
                    ' structure exposes it with no matching Enable property.
                    MaxDeviation = fMaxDeviation
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        '----------------------------------------------------------------------------

        Public ReadOnly Property MinNumActiveGenes() As Integer
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Integer gene threshold, returned as 0 if the guard fires.
                    MinNumActiveGenes = nMinNumActiveGenes
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        '----------------------------------------------------------------------------

        Public ReadOnly Property MaxBarsInTrade() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Guarded here, although the class-level FilterMaxBarsInTrade getter is not.
                    ' The value is still a Single.
                    MaxBarsInTrade = fMaxBarsInTrade
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        '----------------------------------------------------------------------------

        ' MinSNR Filter
        Public ReadOnly Property MinSNR() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' SNR threshold. Its switch bMinSNR has no read-only property in this part of
                    ' the structure.
                    MinSNR = fMinSNR
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        Public ReadOnly Property MinExcursion() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Excursion threshold read under the same native-exception guard.
                    MinExcursion = fMinExcursion
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        '----------------------------------------------------------------------------

        ' Wilder's Risk Filter
        Public ReadOnly Property MinWildersRisk() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Wilder's risk threshold, with the same fallback to 0 when an exception is
                    ' logged.
                    MinWildersRisk = fMinWildersRisk
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        ' DesiredSignals
        Public ReadOnly Property DesiredSignals() As Single
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Guarded here but not at class level. It returns fDesiredSignals, or 0 after
                    ' a logged failure.
                    DesiredSignals = fDesiredSignals
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property
        ''' <summary>
        ''' The Enable properties expose the Boolean half of each field pair. A False result means
        ''' either that the filter is off or that the read failed and was logged.
        ''' </summary>
        Public ReadOnly Property EnableMinPPT() As Boolean
            '----------------------------------------------------------------------------
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Switch for the PPT threshold exposed by MinPPT.
                    EnableMinPPT = bMinPPT
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        Public ReadOnly Property EnableMinAPR() As Boolean
            '----------------------------------------------------------------------------
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Switch for the APR threshold exposed by MinAPR.
                    EnableMinAPR = bMinAPR
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        Public ReadOnly Property EnableMinHits() As Boolean
            '----------------------------------------------------------------------------
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Switch for the Integer hit threshold exposed by MinHits.
                    EnableMinHits = bMinHits
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        Public ReadOnly Property EnableMinUniqueness() As Boolean
            '----------------------------------------------------------------------------
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Switch for the uniqueness threshold exposed by MinUniqueness.
                    EnableMinUniqueness = bMinUniqueness
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

        Public ReadOnly Property EnableMinHitRate() As Boolean
            '----------------------------------------------------------------------------
            Get
                Dim sLastStackTrace As String = String.Empty

                Try
                    ' Switch for MinHitRate, the last Enable property in this structure. Flags
                    ' such as bMaxDeviation and bMinSNR have no Enable property here.
                    EnableMinHitRate = bMinHitRate
                Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sLastStackTrace)
                    LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sLastStackTrace, False)
                    Exit Property
                End Try
            End Get
        End Property

    End Structure

End Class
