''' <summary>
''' Holds compile-time constants that identify the product and its files: version parts, display and
''' short names, file names, extensions, folder names, and matching pairs of system identifiers and
''' namespace names. Later constants are built by concatenating earlier ones, so editing
''' PRODUCT_MAJOR, DISPLAY_VER, PRODUCT_NAME or PRODUCT_NAME_SHORT changes the full version string,
''' display names, process name and license file name together. Because these are Const, their
''' values are copied into every assembly that uses them at compile time, and those assemblies must
''' be rebuilt to see a change.
''' </summary>
Public Module modGlobalConstants
    Public Const RELEASETYPE As enuReleaseType = enuReleaseType.PRERELEASE

    Public Const PRODUCT_MAJOR As String = "22"
    Public Const PRODUCT_VERSION_RELEASE As String = "3"
    Public Const PRODUCT_VERSION_BUILD As String = "26"
    Public Const REVISION_LETTER As String = "I"
    Public Const PRODUCT_VERSION_BUILD_OFFSET As Integer = 1

    Public Const PRODUCT_NAME As String = "OmniTrader"
    Public Const PRODUCT_NAME_SHORT As String = "OT"

    Public Const PRODUCT_XPRESS_NAME As String = "OmniTrader Xpress"
    Public Const PRODUCT_XPRESS_NAME_SHORT As String = "OTX"

    ''' <summary>
    ''' DISPLAY_VER and PRODUCT_DISPLAY_VERSION are separate constants. Only DISPLAY_VER feeds the
    ''' derived names below, so PRODUCT_DISPLAY_VERSION must be edited by hand to stay in step.
    ''' </summary>
    Public Const DISPLAY_VER As String = "2016"

    Public Const PRODUCT_DISPLAY_VERSION As String = "2016"


    Public Const PRODUCT_VERSION_MAIN As String = PRODUCT_MAJOR

    Public Const PRODUCT_VERSION_FULL As String = PRODUCT_MAJOR & _
                                                "." & _
                                                PRODUCT_VERSION_RELEASE & _
                                                "." & _
                                                PRODUCT_VERSION_BUILD & _
                                                ".0"
    Public Const PRODUCT_NAME_FULL As String = PRODUCT_NAME & " " & DISPLAY_VER
    ''' <summary>
    ''' The short name and DISPLAY_VER are joined with no separator, unlike PRODUCT_NAME_FULL, which
    ''' inserts a space. This value is reused for the process name, the exe name and the license
    ''' file name, so changing it renames all of them.
    ''' </summary>
    Public Const PRODUCT_NAME_FULL_SHORT As String = PRODUCT_NAME_SHORT & DISPLAY_VER

    Public Const PRODUCT_XPRESS_NAME_FULL = PRODUCT_XPRESS_NAME & " " & DISPLAY_VER

    Public Const COMPANY_NAME As String = "Contoso Analytics LLC"
    Public Const COMPANY_NAME_SHORT = "Contoso"
    Public Const COPYWRITE_DATE As String = "2015"
    Public Const COPYWRITE As String = "Copyright(c) " & _
                                                COPYWRITE_DATE & _
                                                " " & _
                                                COMPANY_NAME

    Public Const PRODUCT_PROCESS_NAME_NO_EXT = PRODUCT_NAME_FULL_SHORT

    ''' <summary>
    ''' The only difference between the two process-name forms is the ".exe" suffix. Code matching a
    ''' running process must pick the form its API expects.
    ''' </summary>
    Public Const PRODUCT_PROCESS_NAME_WITH_EXT = PRODUCT_PROCESS_NAME_NO_EXT & ".exe"

    Public Const PRODUCTEXENAME As String = PRODUCT_NAME_FULL_SHORT
    Public Const LICENSE_FILE As String = PRODUCT_NAME_FULL_SHORT & ".lfi"
    Public Const PRODUCT_DRIVE = "X:"
    Public Const WEBINI_FILE As String = "OTWeb.INI"

    Public Const INDI_NAMESPACE As String = "OTIndi2016"
    Public Const SYSTEM_NAMESPACE As String = "OTSystems2016"

    Public Const LIBRARY_EXT As String = ".nsl"

    ''' <summary>
    ''' Folder constants begin with a backslash, so they are appended directly to a base path that
    ''' has no trailing separator.
    ''' </summary>
    Public Const PROFILE_DIR As String = "\PROFILES"
    Public Const PROFILE_EXT As String = ".otp"

    Public Const RESULTS_DIR As String = "\RESULTS"
    Public Const RESULTS_EXT As String = ".otr"

    '' ##SUMMARY Name of folder where strategies files are stored.
    Public Const STRATEGY_DIR As String = "\Strategies"
    '' ##SUMMARY Extension to put on saved strategy files.
    Public Const STRATEGY_EXT As String = ".ots"

    '' ##SUMMARY Identifier for Gumball Multiple Moving Averages
    Public Const GMMA As String = "GMMA"

    '' ##SUMMARY Identifier for Pring's Special K System
    Public Const PRING As String = "Pring"

    ''' <summary>
    ''' Each identifier below has a *_NAMESPACE partner further down. Three partners have different
    ''' constant names: CAM goes with CAMPIVOT_NAMESPACE, TB with TRENDBREAK_NAMESPACE, and WOODIES
    ''' with WOODIESCCI_NAMESPACE.
    ''' </summary>
    Public Const FVE As String = "FVE"
    Public Const DBOX As String = "DBox"
    Public Const VOLUMESYSTEM As String = "VolumeSystems"
    Public Const ARMSUPPORT As String = "ARMSupport"
    Public Const CAM As String = "CamPivot"
    Public Const RISINGSTOP As String = "RisingStop"
    Public Const RSITLB As String = "RSITLB"
    Public Const NSP31 As String = "NSP31"
    Public Const TB As String = "TrendBreak"
    Public Const TLB As String = "TLBSystems"
    Public Const TLB2 As String = "TLBSystemsTwo"
    Public Const CANDLEPS As String = "CandlePatternSystems"
    Public Const CPS As String = "PatternSystems"
    Public Const CPS2 As String = "PatternSystemsTwo"
    Public Const VALIDTL As String = "ValidTrendLine"
    Public Const RMSTOP As String = "RMStop"
    Public Const TRADABILITY As String = "TradabilityIndex"
    Public Const WOODIES As String = "WoodiesCCI"

    '' ##SUMMARY Namespace for Gumball Multiple Moving Average
    Public Const GMMA_NAMESPACE As String = "OTGMMA2016"

    '' ##SUMMARY Namespace for Pring's Special K System
    Public Const PRING_NAMESPACE As String = "OTPring2016"

    ''' <summary>
    ''' The namespace strings are literals, not built from DISPLAY_VER, so changing DISPLAY_VER
    ''' leaves them as they are. Most are "OT" plus the identifier plus the suffix that
    ''' INDI_NAMESPACE uses.
    ''' </summary>
    Public Const FVE_NAMESPACE As String = "OTFVE2016"
    Public Const DBOX_NAMESPACE As String = "OTDBox2016"
    Public Const VOLUMESYSTEM_NAMESPACE As String = "OTVolumeSystems2016"
    Public Const ARMSUPPORT_NAMESPACE As String = "OTARMSupport2016"
    Public Const CAMPIVOT_NAMESPACE As String = "OTCamPivot2016"
    Public Const RISINGSTOP_NAMESPACE As String = "OTRisingStop2016"
    Public Const RSITLB_NAMESPACE As String = "OTRSITLB2016"
    Public Const NSP31_NAMESPACE As String = "OTNSP312016"
    Public Const TRENDBREAK_NAMESPACE As String = "OTTrendBreak2016"
    Public Const WOODIESCCI_NAMESPACE As String = "OTWoodiesCCI2016"
    Public Const TLB_NAMESPACE As String = "OTTLBSystems2016"
    Public Const TLB2_NAMESPACE As String = "OTTLBSystemsTwo2016"
    Public Const CANDLEPS_NAMESPACE As String = "OTCandlePatternSystems2016"
    Public Const CPS_NAMESPACE As String = "OTPatternSystems2016"
    Public Const CPS2_NAMESPACE As String = "OTPatternSystemsTwo2016"
    ''' <summary>
    ''' These last three namespaces lack the "OT" prefix the others carry. Any lookup by string must
    ''' use these exact values.
    ''' </summary>
    Public Const VALIDTL_NAMESPACE As String = "ValidTrendLine2016"
    Public Const RMSTOP_NAMESPACE As String = "RMStop2016"
    Public Const TRADABILITY_NAMESPACE As String = "TradabilityIndex2016"
End Module
