' Holds shared string constants for a settings section and its item keys, default web addresses,
' file names, window captions and feedback submission. It also creates two module-level objects
' that every file can reach: a busy-pointer helper and a security object.
Option Strict Off
Option Explicit On


Friend Module modConstants

    '--------------------------------------------------------------------------------
    '    File         : modConstants.vb
    '    Contains     : Global constants
    '--------------------------------------------------------------------------------

    '{{{  Static Information

    ' Any changes to global (not XX_GLOBAL) "final" constants
    ' most likely will break the installation program's generated
    ' file.

    Public Const WEB_SITES_SECT As String = "OT2016_URLs"
    Public Const DEFAULT_URL As String = "http://www.vendor.example/product/support/ot2016/updater/passthru.asp?custsys="
    Public Const DEFAULT_KB_URL As String = "http://www.vendor.example/OT2016/KB/"
    Public Const WEBINI_ITEM As String = "UpdaterPickVersion"
    Public Const KBINI_ITEM As String = "KBURL"

    Public Const PRODUCT_NAME_OMNIPILOT As String = "OmniPilot"
    Public Const PRODUCT_NAME_XPRESS As String = "OTXpress"

    ''' <summary>
    ''' The leading backslash lets these paths be appended directly to a folder path that has no
    ''' trailing separator; the log file names have no leading backslash.
    ''' </summary>
    Public Const PRODUCT_INI As String = "\Ot.otd"
    Public Const PRODUCT_WEB_INI As String = "\Database\OTWeb.ini"
    Public Const PRODUCT_LOG_FILE As String = "OT.log"
    Public Const FOLIOFN_LOG_FILE As String = "FOLIOfn.log"
    Public Const PRODUCT_ORIG_VER As String = "Logs\OrigVer.log"

    Public Const MAIN_FORM_CAPTION As String = "OT Quality Feedback"
    Public Const MAIN_FORM_CAPTION_OMNIPILOT As String = "OmniPilot Quality Feedback"

    ''' <summary>
    ''' The submit path begins with a slash, so it joins the site string by plain concatenation.
    ''' </summary>
    Public Const PRODUCT_SUBMIT_URL As String = "/bin_Logging/QAOTLog.asp"
    Public Const PRODUCT_SUBMIT_SITE As String = "http://www.feedback.example"

    ' various project constants to be used in code
    Friend Const PROJECT_NAME As String = "VALLELIO"
    Friend Const PROJECT_NAME_SHORT As String = "VALLELIO"
    Friend Const PROJECT_NAMESPACE As String = "OTNSQA2016"

    '}}}

    Public goMouse As New OTUtility2016.CBusy
    Public goSecurity As New CSecurity
End Module
