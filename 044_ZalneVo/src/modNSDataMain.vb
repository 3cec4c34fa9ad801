' Holds the project constants and the shared global state: folder paths, a connection handle,
' window handles, manager objects and a reader-writer lock. All of these are plain fields that
' other code reads or assigns directly. Nothing here initialises the object fields, so they stay
' Nothing until other code sets them.
Imports Microsoft.Win32
Imports DrasaDex
Imports OTVendorUtils2016
Imports OTEditor2016
Imports System.Threading

Public Module modNSDataMain

#Region " Constants "

    Friend Const PROJECT_NAME As String = "DataFeed"
    Friend Const PROJECT_NAME_SHORT As String = "NSData"
    Friend Const PROJECT_NAMESPACE As String = "ZalneVo"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\NSData.snk"
    Friend Const VENDORSDATABASE As String = "\Dlls\Vendors.otd"
    Friend Const INDEXTRANSLATIONID As String = "NSData"
    Friend Const VENDORTRANSLATIONID As String = "11"
    Friend Const VENDORTRANSLATIONIDFUTURES As String = "14"
    Friend Const WEBINI As String = "\Database\OTWeb.INI"

    'INI database attributes
    Friend Const INI_DB As String = "\OT.otd"
    Friend Const INI_TABLE As String = "INI"

#End Region

#Region " Variable Declarations "

    Public gsRootPath As String
    Public gsPath As String
    Friend mnConnectionHandle As Integer

    Public gsAdminMessageTitle As String = ""
    Public gsAdminMessageText As String = ""
    Public gsComputerId As String = ""

    Public goDPMgr As IOTDPMgr
    Public goIndiLib As CIndicatorLibBase

    Public gnAppWindow As IntPtr
    Public gnFLAppWindow As IntPtr
    Public gbServerScans As Boolean

    Public gnAdminMessageId As Integer
    Public goSymbolListManager As CSymbolListManager
    Public goGroupsManager As CCustomGroupManager
    Public goOmniVestManager As COmniVestAccountsManager

    Friend gbAdminMsgSaved As Boolean
    Friend moTranslation As CVendorsUtils

    Friend mnTranslation As Integer
    Friend gctlOmniScans As ctlOmniScans
    Friend goSecurity As CSecurity
    Friend gsNirvanaINI As String
    Friend gsOmniDataINI As String

    ''' <summary>
    ''' Created with NoRecursion, so a thread that already holds this lock and tries to enter it
    ''' again gets a LockRecursionException instead of re-entering. A caller must release the lock
    ''' before acquiring it again.
    ''' </summary>
    Friend goCheckEntitlementsLock As New ReaderWriterLockSlim(LockRecursionPolicy.NoRecursion)

    Public goSignalWatch As IOTSignalWatch

#End Region

End Module
