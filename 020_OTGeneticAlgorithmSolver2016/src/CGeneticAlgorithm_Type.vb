Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports DrasaDex
Imports OTUtility2016
Imports System.Collections.Concurrent
Partial Public Class CGeneticAlgorithm
    Implements ISerializable




    ''' <summary>
    ''' Every property in this class has the same shape. The getter wraps a plain field read in a
    ''' Try whose Catch is guarded by a native-exception filter. The setter stores the value as
    ''' given, with no range check and no logging.
    ''' </summary>
    Public Property DataPeriod As Boolean
        Get
            'mbDataPeriod
            Dim sNativeInfo As String = String.Empty
            ' The When filter runs before the stack unwinds, and that is the only point where
            ' Marshal.GetExceptionPointers still describes the current exception. Moving the call
            ' into the Catch body would lose that information. When FilterNativeException returns
            ' False, the exception is not caught here and goes on to the caller.
            Try
                ' Assigning to the property's own name inside Get sets the return value; it does
                ' not call the setter or recurse. If this line were skipped, the getter would
                ' return the type's default value.
                DataPeriod = mbDataPeriod
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' Err.Number and Err.Description are filled from ex on entering the Catch block.
                ' After logging, the getter does not rethrow; it returns the default value, False
                ' here. sNativeInfo is added to the logged text after the managed stack trace.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            ' Unlike the getter, the setter has no Try block and no filter. The same holds for
            ' every property below, so nothing raised while a value is written is ever passed to
            ' LogError here.
            mbDataPeriod = value
        End Set
    End Property

    ''' <summary>
    ''' BarsPriorTo keeps a full 32-bit Integer, so any value from Integer.MinValue to
    ''' Integer.MaxValue passes through unchanged. Assigning a Long above 2147483647 throws
    ''' OverflowException during the narrowing conversion in the caller, before this setter runs.
    ''' </summary>
    Public Property BarsPriorTo As Integer
        Get
            'mnBarsPriorTo
            Dim sNativeInfo As String = String.Empty
            ' The Try covers just the single field read, so the filter and LogError can only be
            ' reached from that one assignment.
            Try
                ' On the Catch path BarsPriorTo returns 0, the same value as a field never set.
                BarsPriorTo = mnBarsPriorTo
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' The logged detail is the managed stack trace, two line breaks (which leave a
                ' blank line), a fixed heading and then the native text. If ex.StackTrace were
                ' Nothing, the & operator would treat it as an empty string, so the heading would
                ' still appear.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            ' Negative and zero counts are stored as given.
            mnBarsPriorTo = value
        End Set
    End Property

    ''' <summary>
    ''' The whole Date value is stored, time of day included. A value set at 2:30 PM reads back at
    ''' 2:30 PM, so a caller comparing it with a date-only value has to drop the time part itself.
    ''' </summary>
    Public Property LastDate As Date
        Get
            'mdLastDate
            Dim sNativeInfo As String = String.Empty
            ' sNativeInfo starts as String.Empty. If it is still empty when LogError runs, the log
            ' entry ends with the heading line and nothing after it.
            Try
                ' On the Catch path LastDate returns Date.MinValue, which a caller cannot tell
                ' apart from a date never set.
                LastDate = mdLastDate
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' Both ex and the Err values taken from it are passed, so LogError receives the
                ' same failure in two forms.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Date)
            mdLastDate = value
        End Set
    End Property

    ''' <summary>
    ''' Int16 limits the rate to -32768 through 32767. Assigning 40000 from an Integer throws
    ''' OverflowException in the narrowing conversion at the call site, and the setter body never
    ''' runs.
    ''' </summary>
    Public Property MutationRate As Int16
        Get
            'mnMutationRate
            Dim sNativeInfo As String = String.Empty
            ' The read is a plain copy of the field with no scaling or clamping, so a stored 150
            ' comes back as 150.
            Try
                ' On the Catch path MutationRate returns 0.
                MutationRate = mnMutationRate
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' The Catch ends without a Throw, so a caller that reads this property inside a
                ' loop keeps running with 0 instead of stopping.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Int16)
            ' Any Int16 is stored as given, including 0 and negative rates.
            mnMutationRate = value
        End Set
    End Property

    ''' <summary>
    ''' Single holds about seven significant digits. Storing 1234567.89 reads back as 1234568, and
    ''' 0.1 reads back as the nearest Single, which is not equal to the Double 0.1 when the two are
    ''' compared.
    ''' </summary>
    Public Property ConstraintMinProfit As Single
        Get
            ' This is a fresh local on each call, so native info captured during one failed read
            ' never appears in the log entry of another.
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinProfit = mfConstraintMinProfit
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' This is the same logging call as in every getter. Only the managed stack trace
                ' differs between properties, and it shows which getter failed.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            ' NaN and positive or negative infinity are stored as given. Every ordered comparison
            ' against NaN is False, so a NaN threshold never tests as less than or greater than
            ' any value.
            mfConstraintMinProfit = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is kept in its own field, apart from mfConstraintMinProfit, and neither setter
    ''' writes the other field. A caller can change the threshold without touching the flag, and the
    ''' reverse. The same pairing holds for each Enabled property below.
    ''' </summary>
    Public Property ConstraintMinProfitEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Reading the flag never reads the paired threshold field, so the two values are
                ' fetched by separate calls, each through its own Try.
                ConstraintMinProfitEnabled = mbConstraintMinProfitEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbConstraintMinProfitEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps negative values as they are. A stored -5.0 reads back as -5.0, with no
    ''' clamping to zero.
    ''' </summary>
    Public Property ConstraintMinAPR As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinAPR = mfConstraintMinAPR
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            ' Setting this value does not touch mfConstraintMinProfit or any other constraint
            ' field. Each setter below writes exactly one field.
            mfConstraintMinAPR = value
        End Set
    End Property

    ''' <summary>
    ''' This is a Single threshold with the same precision limits as ConstraintMinProfit: about
    ''' seven significant digits, with NaN and infinities stored as given.
    ''' </summary>
    Public Property ConstraintMinHRProfit As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinHRProfit = mfConstraintMinHRProfit
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfConstraintMinHRProfit = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mfConstraintMinAPR. Its False default holds until a caller sets it,
    ''' whatever value the APR threshold has.
    ''' </summary>
    Public Property ConstraintMinAPREnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinAPREnabled = mbConstraintMinAPREnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbConstraintMinAPREnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts zero and negative values. A stored 0.0 reads back as 0.0, and the
    ''' getter's Catch path also returns 0.0, so the two outcomes look the same to a caller.
    ''' </summary>
    Public Property ConstraintMinRewardRisk As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinRewardRisk = mfConstraintMinRewardRisk
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfConstraintMinRewardRisk = value
        End Set
    End Property

    ''' <summary>
    ''' ConstraintMinHits is an Integer, so a fractional hit count cannot be stored. Assigning the
    ''' Double 2.5 under implicit conversion uses banker's rounding and stores 2, while 3.5 stores
    ''' 4.
    ''' </summary>
    Public Property ConstraintMinHits As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinHits = mnConstraintMinHits
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            ' Negative counts are stored as given. No check ties this value to FilterHits or to
            ' any other count.
            mnConstraintMinHits = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mnConstraintMinHits, and the same independence from its threshold
    ''' applies.
    ''' </summary>
    Public Property ConstraintMinHitsEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinHitsEnabled = mbConstraintMinHitsEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbConstraintMinHitsEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The uniqueness threshold is a Single with no range check, so values above 1 or below 0 are
    ''' kept exactly as passed in.
    ''' </summary>
    Public Property ConstraintMinUniqueness As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinUniqueness = mfConstraintMinUniqueness
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfConstraintMinUniqueness = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mfConstraintMinUniqueness. Like the other Boolean getters, it returns
    ''' False both when unset and on the Catch path.
    ''' </summary>
    Public Property ConstraintMinUniquenessEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinUniquenessEnabled = mbConstraintMinUniquenessEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbConstraintMinUniquenessEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The hit-rate threshold is a separate Single from FilterHitRate. Setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Public Property ConstraintMinHitRate As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinHitRate = mfConstraintMinHitRate
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfConstraintMinHitRate = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mfConstraintMinHitRate.
    ''' </summary>
    Public Property ConstraintMinHitRateEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinHitRateEnabled = mbConstraintMinHitRateEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbConstraintMinHitRateEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' This is the only Max constraint in this group. The setter handles it exactly like the Min
    ''' thresholds, so any Single, including a negative one, is kept.
    ''' </summary>
    Public Property ConstraintMaxExcursion As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMaxExcursion = mfConstraintMaxExcursion
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfConstraintMaxExcursion = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mfConstraintMaxExcursion.
    ''' </summary>
    Public Property ConstraintMaxExcursionEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMaxExcursionEnabled = mbConstraintMaxExcursionEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbConstraintMaxExcursionEnabled = value
        End Set
    End Property


    ''' <summary>
    ''' ConstraintMinNumActiveGenes has no Enabled partner among these properties. Its value is
    ''' always returned as stored, with no flag beside it.
    ''' </summary>
    Public Property ConstraintMinNumActiveGenes As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConstraintMinNumActiveGenes = mnConstraintMinNumActiveGenes
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            ' Zero and negative counts are stored as given. Values above Integer.MaxValue cannot
            ' reach this setter, because the conversion at the call site throws first.
            mnConstraintMinNumActiveGenes = value
        End Set
    End Property


    ''' <summary>
    ''' The enum property stores whatever enuFitnessType value it is given. Enum.IsDefined is not
    ''' called, so an Integer cast to enuFitnessType with no named member is stored and read back
    ''' unchanged.
    ''' </summary>
    Public Property FitnessType As enuFitnessType
        Get
            'from enum enuFitnessType, FitnessType
            Dim sNativeInfo As String = String.Empty
            Try
                ' On the Catch path FitnessType returns the value-0 member, the same as when it
                ' was never set.
                FitnessType = mnFitnessType
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As enuFitnessType)
            ' The field and the property share the enum type, so this assignment makes no
            ' conversion and cannot overflow.
            mnFitnessType = value
        End Set
    End Property

    ''' <summary>
    ''' ReRun is a plain Boolean. No getter or setter shown here reads it, so setting it affects
    ''' nothing in these properties.
    ''' </summary>
    Public Property ReRun As Boolean
        Get
            'mbRerun
            Dim sNativeInfo As String = String.Empty
            Try
                ' On the Catch path ReRun returns False, the same as when the flag is off.
                ReRun = mbRerun
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbRerun = value
        End Set
    End Property

    ''' <summary>
    ''' The Filter values use fields of their own, separate from the Constraint fields. Setting
    ''' FilterProfit to 100 leaves ConstraintMinProfit at whatever value it had.
    ''' </summary>
    Public Property FilterProfit As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterProfit = mfFilterProfit
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfFilterProfit = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mfFilterProfit. Its setter stores the Boolean alone and does not check
    ''' whether the profit value was ever set.
    ''' </summary>
    Public Property FilterProfitEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterProfitEnabled = mbFilterProfitEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbFilterProfitEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' FilterAPR follows the same Single rules as ConstraintMinAPR, but the two are stored in
    ''' different fields.
    ''' </summary>
    Public Property FilterAPR As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterAPR = mfFilterAPR
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfFilterAPR = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mfFilterAPR.
    ''' </summary>
    Public Property FilterAPREnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterAPREnabled = mbFilterAPREnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbFilterAPREnabled = value
        End Set
    End Property

    ''' <summary>
    ''' The standard-deviation value is a Single, and a negative value is stored as given.
    ''' </summary>
    Public Property FilterStdDev As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterStdDev = mfFilterStdDev
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfFilterStdDev = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mfFilterStdDev.
    ''' </summary>
    Public Property FilterStdDevEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterStdDevEnabled = mbFilterStdDevEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbFilterStdDevEnabled = value
        End Set
    End Property


    ''' <summary>
    ''' FilterHits is an Integer stored separately from mnConstraintMinHits. The Double 7.5 converts
    ''' to 8 under implicit conversion, because the rounding goes to the even neighbour.
    ''' </summary>
    Public Property FilterHits As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterHits = mnFilterHits
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            mnFilterHits = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mnFilterHits.
    ''' </summary>
    Public Property FilterHitsEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterHitsEnabled = mbFilterHitsEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbFilterHitsEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' FilterHitRate is a Single with no range check, so values outside 0 to 1 are kept as passed.
    ''' </summary>
    Public Property FilterHitRate As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterHitRate = mfFilterHitRate
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Single)
            mfFilterHitRate = value
        End Set
    End Property

    ''' <summary>
    ''' This flag pairs with mfFilterHitRate. It is the last getter with the logged, swallowed
    ''' Catch, and it returns False on that path.
    ''' </summary>
    Public Property FilterHitRateEnabled As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                FilterHitRateEnabled = mbFilterHitRateEnabled
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            ' As in every setter here, the value is stored without a check, a lock or a log entry.
            mbFilterHitRateEnabled = value
        End Set
    End Property

End Class
