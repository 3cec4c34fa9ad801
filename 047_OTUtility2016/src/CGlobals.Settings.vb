' Exposes version numbers, program-wide settings, shared service managers and entitlement flags as
' properties of CGlobals, so callers reach them through one object. Every getter copies a field or
' module-level value into the property's implicit return variable inside a Try block. If the
' native-exception filter accepts an error, the getter logs it and returns its type's default: 0,
' False or Nothing. Setters write straight to the backing store with no error wrapper and no
' checks. REVISION is computed from BUILD_NUMBER. The manager properties read and write
' modUtilityMain's storage directly, so a value set through one path is visible through the other.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports DrasaDex.modMain
Imports DrasaDex.modOTError

Partial Public Class CGlobals

#Region "Product Versioning"

    ''' <summary>
    ''' Hard-coded build number. REVISION reads this property, so changing the value here changes
    ''' REVISION by the same amount.
    ''' </summary>
    Public ReadOnly Property BUILD_NUMBER() As Integer
        Get
            Const sSOURCE_NAME As String = "CGlobals.BUILD_NUMBER"
            ' sEH starts empty and is passed to the exception filter. Whatever it holds afterward
            ' is appended to the logged stack trace under the native-exception heading.
            Dim sEH As String = String.Empty

            ' The Catch below uses a When filter, which runs before the stack unwinds, so
            ' Marshal.GetExceptionPointers still describes the faulting exception. If the filter
            ' returns False, the exception is not caught here and reaches the caller unchanged.
            Try
                ' The string literal becomes the Integer 26 through an implicit conversion, which
                ' compiles only because Option Strict is Off. A literal that does not parse as a
                ' number would compile but throw here at run time.
                BUILD_NUMBER = "26"
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                ' Reached only when the filter accepted the exception. Entering the Catch fills
                ' the VB Err object, so Err.Number and Err.Description describe this exception.
                ' The return variable was never assigned, so the getter returns 0.
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Packs the release and build numbers into one integer, with the release in the thousands and
    ''' the build below.
    ''' </summary>
    Public ReadOnly Property REVISION() As Integer
        Get
            Const sSOURCE_NAME As String = "CGlobals.REVISION"
            Dim sEH As String = String.Empty

            Try
                ' CInt converts PRODUCT_VERSION_RELEASE first and then scales it. For example, a
                ' release of 3 gives 3 * 1000 + 26 = 3026. The two parts stay separable only while
                ' BUILD_NUMBER is below 1000.
                REVISION = CInt(PRODUCT_VERSION_RELEASE) * 1000 + BUILD_NUMBER
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                ' If CInt rejects PRODUCT_VERSION_RELEASE and the filter accepts that error, it is
                ' logged and REVISION returns 0 instead of throwing.
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the constant 1. Nothing in this class adds it to BUILD_NUMBER or REVISION.
    ''' </summary>
    Public ReadOnly Property BUILD_OFFSET() As Integer
        Get
            Const sSOURCE_NAME As String = "CGlobals.BUILD_OFFSET"
            Dim sEH As String = String.Empty

            Try
                BUILD_OFFSET = 1
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Only reads RELEASETYPE and hands it back typed as enuReleaseType. This property never
    ''' changes it.
    ''' </summary>
    Public ReadOnly Property RELEASE_TYPE() As enuReleaseType
        Get
            Const sSOURCE_NAME As String = "CGlobals.RELEASE_TYPE"
            Dim sEH As String = String.Empty

            Try
                ' If the read fails and is caught, the result is the enum's zero value, which may
                ' not match any named member.
                RELEASE_TYPE = RELEASETYPE
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property
#End Region
#Region "Globals"

    'All Set Up Charting stuff
    'The graph mode.
    ''' <summary>
    ''' The graph mode lives in an instance field. Two CGlobals instances can therefore hold
    ''' different modes, unlike AutoTesting and InternetTimeOut.
    ''' </summary>
    Public Property GraphMode() As enuPCDGraphMode
        Get
            Const sSOURCE_NAME As String = "CGlobals.GraphMode"
            Dim sEH As String = String.Empty

            Try
                ' Reads the instance field mnGraphMode, so the value comes from whichever CGlobals
                ' object the caller holds.
                GraphMode = mnGraphMode
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As enuPCDGraphMode)
            ' No range check: any enuPCDGraphMode value is stored as given, including an integer
            ' cast to the enum that names no member.
            mnGraphMode = Value
        End Set
    End Property


    'The chart template - used as default
    ''' <summary>
    ''' The template name is returned exactly as stored. It is Nothing until first set, and an empty
    ''' string is kept unchanged.
    ''' </summary>
    Public Property ChartTemplate() As String
        Get
            Const sSOURCE_NAME As String = "CGlobals.ChartTemplate"
            Dim sEH As String = String.Empty

            Try
                ChartTemplate = msChartTemplate
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As String)
            msChartTemplate = Value
        End Set
    End Property


    'OT Scanning stuff - AutoTesting Mode stuff
    Public Property AutoTesting() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.AutoTesting"
            Dim sEH As String = String.Empty

            Try
                ' Returns gbAutoTesting as it stands, or False when a caught error ends the getter
                ' early.
                AutoTesting = gbAutoTesting
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Written directly and unchecked. The next AutoTesting read returns exactly this
            ' value.
            gbAutoTesting = Value
        End Set
    End Property


    'Internet stuff
    Public Property InternetTimeOut() As Integer
        Get
            Const sSOURCE_NAME As String = "CGlobals.InternetTimeOut"
            Dim sEH As String = String.Empty

            Try
                ' Returns gnInternetTimeOut as stored. A caught error yields 0, which callers
                ' cannot tell apart from a stored zero.
                InternetTimeOut = gnInternetTimeOut
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' Stored unchecked, so zero or negative values reach gnInternetTimeOut unchanged.
            gnInternetTimeOut = Value
        End Set
    End Property

    'System stuff
    ''' <summary>
    ''' The getter returns the stored reference itself, so callers share the same CUtility object
    ''' that was assigned.
    ''' </summary>
    Public Property Utility() As CUtility
        Get
            Const sSOURCE_NAME As String = "CGlobals.Utility"
            Dim sEH As String = String.Empty

            Try
                ' Returns the stored reference itself. It is Nothing if no CUtility has been
                ' assigned.
                Utility = moUtility
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As CUtility)
            ' Replacing the reference changes what every later Utility read returns. The previous
            ' object is not disposed or otherwise touched here.
            moUtility = Value
        End Set
    End Property


    ''' <summary>
    ''' Read-only view of goEventProcessingManager. Callers get that same reference, or Nothing if
    ''' it is unassigned or a caught error occurs.
    ''' </summary>
    Public ReadOnly Property EventProcessingManager() As CEventProcessingManager
        Get
            Const sSOURCE_NAME As String = "CGlobals.EventProcessingManager"
            Dim sEH As String = String.Empty

            Try
                EventProcessingManager = goEventProcessingManager
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Passes the module-level broker manager through CGlobals for callers that reach it via this
    ''' object.
    ''' </summary>
    <Obsolete(".Net should use goBrokerManager directly!")>
Public Property goBrokerManager() As IBrokerManager
        Get
            Const sSOURCE_NAME As String = "CGlobals.goBrokerManager"
            Dim sEH As String = String.Empty

            Try
                ' The module prefix is required because this property has the same name.
                ' Unqualified, the name inside the getter would mean the property's own return
                ' variable, so the module value would never be read.
                goBrokerManager = modUtilityMain.goBrokerManager
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As IBrokerManager)
            ' Assigns the module field itself, so the new manager is what every later read of
            ' modUtilityMain.goBrokerManager returns, not only reads through this property.
            modUtilityMain.goBrokerManager = Value
        End Set
    End Property


    'ALERT MANAGER
    <Obsolete(".Net should use goAlertManager directly!")>
Public Property goAlertManager() As IAlertManager
        Get
            Const sSOURCE_NAME As String = "CGlobals.goAlertManager"
            Dim sEH As String = String.Empty

            Try
                ' Qualified with modUtilityMain for the same reason as the broker manager: the
                ' property shares the module member's name.
                goAlertManager = modUtilityMain.goAlertManager
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As IAlertManager)
            ' Writes the module-level alert manager. Code that uses modUtilityMain.goAlertManager
            ' directly sees the change immediately.
            modUtilityMain.goAlertManager = Value
        End Set
    End Property



    <Obsolete(".Net should use goMainWindow directly!")>
Public Property goMainWindow() As IWindowInfo
        Get
            Const sSOURCE_NAME As String = "CGlobals.goMainWindow"
            Dim sEH As String = String.Empty

            Try
                ' Qualified with modUtilityMain to reach the module value, since the unqualified
                ' name would mean this property's return variable.
                goMainWindow = modUtilityMain.goMainWindow
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try

        End Get
        Set(ByVal Value As IWindowInfo)
            ' Replaces the module-level window reference that every other user of
            ' modUtilityMain.goMainWindow reads.
            modUtilityMain.goMainWindow = Value
        End Set
    End Property


    ''' <summary>
    ''' Read-only: callers can obtain the easy-setup manager here but cannot replace it through
    ''' CGlobals.
    ''' </summary>
    <Obsolete("Intented for VB6 access only - .Net should use goMainWindow directly!")>
Public ReadOnly Property EasySetupsManagerVB6() As IEasySetupManager
        Get
            Const sSOURCE_NAME As String = "CGlobals.EasySetupsManagerVB6"
            Dim sEH As String = String.Empty

            Try
                ' The property name differs from goEasySetupManager, so no qualification is needed
                ' to reach that value.
                EasySetupsManagerVB6 = goEasySetupManager
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Read-only access to the dynamic trend manager, following the same pattern as
    ''' EasySetupsManagerVB6.
    ''' </summary>
    <Obsolete("Intented for VB6 access only - .Net should use goMainWindow directly!")>
Public ReadOnly Property DynamicTrendManagerVB6() As IDynamicTrendManager
        Get
            Const sSOURCE_NAME As String = "CGlobals.DynamicTrendManagerVB6"
            Dim sEH As String = String.Empty

            Try
                ' Returns goDynamicTrendManager as is, or Nothing when it is unassigned or a
                ' caught error occurs.
                DynamicTrendManagerVB6 = goDynamicTrendManager
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property
#End Region
#Region "More Globals"

    'SW Live Data update variable

    Public ReadOnly Property SWLiveInstalled() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.SWLiveInstalled"
            Dim sEH As String = String.Empty

            Try
                ' There is no setter, so callers cannot change mbSWLiveInstalled through this
                ' property. A caught error makes the getter return False.
                SWLiveInstalled = mbSWLiveInstalled
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property


    Public ReadOnly Property SWLivePath() As String
        Get
            Const sSOURCE_NAME As String = "CGlobals.SWLivePath"
            Dim sEH As String = String.Empty

            Try
                ' Returned without checking that the path exists or is non-empty. Nothing comes
                ' back if the field was never assigned.
                SWLivePath = msSWLivePath
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
    End Property

    'Option chain viewer
    Public Property OptionChainUpdateInterval() As Integer
        Get
            Const sSOURCE_NAME As String = "CGlobals.OptionChainUpdateInterval"
            Dim sEH As String = String.Empty

            Try
                ' Returns the stored interval as is. A caught error yields 0.
                OptionChainUpdateInterval = mnOptionChainUpdateInterval
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is accepted, zero and negative included, and read back unchanged.
            mnOptionChainUpdateInterval = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain Boolean flag: the getter returns the last value set, False by default or after a
    ''' caught error.
    ''' </summary>
    Public Property OptionChainStayOnTop() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.OptionChainStayOnTop"
            Dim sEH As String = String.Empty

            Try
                OptionChainStayOnTop = mbOptionChainStayOnTop
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOptionChainStayOnTop = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain Boolean flag, read and written exactly like OptionChainStayOnTop but kept in a
    ''' separate field.
    ''' </summary>
    Public Property OptionChainLockSymbol() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.OptionChainLockSymbol"
            Dim sEH As String = String.Empty

            Try
                OptionChainLockSymbol = mbOptionChainLockSymbol
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbOptionChainLockSymbol = Value
        End Set
    End Property

    'Add ins
    Public Property ModelingDataUpdate() As enuModelingDataUpdate
        Get
            Const sSOURCE_NAME As String = "CGlobals.ModelingDataUpdate"
            Dim sEH As String = String.Empty

            Try
                ' Returns mnModelingDataUpdate, or the enum's zero value after a caught error.
                ModelingDataUpdate = mnModelingDataUpdate
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As enuModelingDataUpdate)
            ' No validation: any enuModelingDataUpdate value, named or not, is stored.
            mnModelingDataUpdate = Value
        End Set
    End Property

    ''' <summary>
    ''' The Renko, RangeBar and PF calculation prices use the same enuNTBCalcPrice type but separate
    ''' fields, so setting one leaves the other two unchanged.
    ''' </summary>
    Public Property RenkoCalculationPrice() As enuNTBCalcPrice
        Get
            Const sSOURCE_NAME As String = "CGlobals.RenkoCalculationPrice"
            Dim sEH As String = String.Empty

            Try
                RenkoCalculationPrice = mnRenkoCalculationPrice
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As enuNTBCalcPrice)
            mnRenkoCalculationPrice = Value
        End Set
    End Property

    Public Property RangeBarCalculationPrice() As enuNTBCalcPrice
        Get
            Const sSOURCE_NAME As String = "CGlobals.RangeBarCalculationPrice"
            Dim sEH As String = String.Empty

            Try
                RangeBarCalculationPrice = mnRangeBarCalculationPrice
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As enuNTBCalcPrice)
            ' Stores only the RangeBar price. RenkoCalculationPrice and PFCalculationPrice keep
            ' their own values.
            mnRangeBarCalculationPrice = Value
        End Set
    End Property

    Public Property PFCalculationPrice() As enuNTBCalcPrice
        Get
            Const sSOURCE_NAME As String = "CGlobals.PFCalculationPrice"
            Dim sEH As String = String.Empty

            Try
                PFCalculationPrice = mnPFCalculationPrice
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As enuNTBCalcPrice)
            ' Stores only the PF price, independent of the other two calculation-price settings.
            mnPFCalculationPrice = Value
        End Set
    End Property

    'OmniScan
    Public Property OmniScanFilterTradingDays() As Integer
        Get
            Const sSOURCE_NAME As String = "CGlobals.OmniScanFilterTradingDays"
            Dim sEH As String = String.Empty

            Try
                ' Returns the stored day count. A caught error yields 0.
                OmniScanFilterTradingDays = mnOmniScanFilterTradingDays
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' Stored unchecked. Zero or negative counts reach mnOmniScanFilterTradingDays as
            ' given.
            mnOmniScanFilterTradingDays = Value
        End Set
    End Property

    'OmniVest
    Public Property ShowOmniVestAccounts() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.ShowOmniVestAccounts"
            Dim sEH As String = String.Empty

            Try
                ShowOmniVestAccounts = mbShowOmniVestAccounts
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' Written directly. The next ShowOmniVestAccounts read returns this value.
            mbShowOmniVestAccounts = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain Boolean flag with the same get and set pattern as the other settings. It is False
    ''' until set.
    ''' </summary>
    Public Property EnableServerSignals() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.EnableServerSignals"
            Dim sEH As String = String.Empty

            Try
                EnableServerSignals = mbEnableServerSignals
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbEnableServerSignals = Value
        End Set
    End Property

    'Entitlements
    ''' <summary>
    ''' The entitlement flags default to False until set, and the getters report exactly what was
    ''' last assigned.
    ''' </summary>
    Public Property EntitledForOptions() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.EntitledForOptions"
            Dim sEH As String = String.Empty

            Try
                EntitledForOptions = mbEntitledForOptions
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbEntitledForOptions = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept in its own field, so setting EntitledForOptions does not affect this flag.
    ''' </summary>
    Public Property EntitledForOmniDataDelayed() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.EntitledForOmniDataDelayed"
            Dim sEH As String = String.Empty

            Try
                EntitledForOmniDataDelayed = mbEntitledForOmniDataDelayed
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbEntitledForOmniDataDelayed = Value
        End Set
    End Property

    ''' <summary>
    ''' Separate entitlement flag: set and read on its own, unaffected by the other two.
    ''' </summary>
    Public Property EntitledForStrategyUpload() As Boolean
        Get
            Const sSOURCE_NAME As String = "CGlobals.EntitledForStrategyUpload"
            Dim sEH As String = String.Empty

            Try
                EntitledForStrategyUpload = mbEntitledForStrategyUpload
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbEntitledForStrategyUpload = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns msNirvanaId as assigned, with no trimming. Nothing comes back until it is set.
    ''' </summary>
    Public Property NirvanaId() As String
        Get
            Const sSOURCE_NAME As String = "CGlobals.NirvanaId"
            Dim sEH As String = String.Empty

            Try
                NirvanaId = msNirvanaId
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As String)
            msNirvanaId = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter performs no transformation: the string comes back exactly as last assigned, or
    ''' Nothing if it was never set.
    ''' </summary>
    Public Property NirvanaPassword() As String
        Get
            Const sSOURCE_NAME As String = "CGlobals.NirvanaPassword"
            Dim sEH As String = String.Empty

            Try
                NirvanaPassword = msNirvanaPassword
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEH)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEH, False)
            End Try
        End Get
        Set(ByVal Value As String)
            ' Overwrites the stored string with the value given. Nothing and empty strings are
            ' kept as is.
            msNirvanaPassword = Value
        End Set
    End Property
#End Region
End Class
