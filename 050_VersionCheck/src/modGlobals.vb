Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

''' <summary>
''' Process-wide state for the whole assembly; the folder path fields hold Nothing until they are
''' assigned.
''' </summary>
Module modGlobals
	
	Public gsProductINI As String
	
	'System directory path (c:\windows\system)
	Public gsWinSysDir As String
    'Windows directory path (c:\windows)
    Public gsWinDir As String
    'Windows system drive letter (c:\)
    Public gsWinDrive As String
	'Temporary directory path (c:\windows\temp)
	Public gsTempDir As String
	'Product folder in the Windows Directory (c:\windows\tablemgr)
	Public gsProductDir As String
	'Applications dir (c:\program files, or similar)
	Public gsAppPath As String
	'Common Files directory
	Public gsCommonDir As String
	
	''' <summary>
	''' Created with the module and shared by every caller, so all code uses the same busy cursor,
	''' security helper and DAO engine instead of separate instances.
	''' </summary>
	Public goMouse As CBusy = New CBusy
	Public goSecurity As CSecurityEx = New CSecurityEx
	''' <summary>
	''' One DAO engine for the process; DAO.DBEngineClass is the creatable class behind the DBEngine
	''' interface type of the field.
	''' </summary>
	Public goDBEngine As DAO.DBEngine = New DAO.DBEngineClass
	
End Module

''' <summary>
''' Each constant repeats, in upper case, the id in the aguid comment above it; change both together
''' so they never disagree. CIni, CBusy and frmMsgBox keep separate class and interface ids, and
''' frmMsgBox also has an event id, so those values must stay distinct. Friend limits the constants
''' to this assembly.
''' </summary>
Module modGUIDs
	'********* component classids & event/interface ids *********
	'<aguid id="e9491bf0-d498-41aa-a403-a56455398dca" objclass="VCheck" type="assembly"></aguid>
	Friend Const ASSEMBLY_GUID As String = "E9491BF0-D498-41AA-A403-A56455398DCA"
	'********* component classids & event/interface ids *********
	'<aguid id="4efdc592-f5c4-4f7e-b223-3fb02cb7487d" objclass="VCheck.INSInI" type="class" interface="INSInI">
	Friend Const INSINIGUID As String = "4EFDC592-F5C4-4F7E-B223-3FB02CB7487D"
    '********* component classids & event/interface ids *********
    '<aguid id="5e97cdba-9697-4655-9c2b-51d9ee438e19" objclass="VCheck.INSDisplaySettings" type="class" interface="INSDisplaySettings">
    Friend Const INSDisplaySettingsGUID As String = "5E97CDBA-9697-4655-9C2B-51D9EE438E19"
    '********* component classids & event/interface ids *********
    '<aguid id="53f83f3b-4033-4879-81ee-3457d5947eda" objclass="VCheck.CIni" type="class" interface="CIni">
    Friend Const CIniClassId As String = "53F83F3B-4033-4879-81EE-3457D5947EDA"
	'<aguid id="7D88BEF8-B76E-4BE2-BC96-A4255BCF8E22" objclass="VCheck.CIni" type="interface">
	Friend Const CIniInterfaceId As String = "7D88BEF8-B76E-4BE2-BC96-A4255BCF8E22"

	'********* component classids & event/interface ids *********
	'<aguid id="a9bf1c61-f841-4640-b877-59d463a3a7e2" objclass="VCheck.CBusy" type="class" interface="CBusy">
	Friend Const CBusyClassId As String = "A9BF1C61-F841-4640-B877-59D463A3A7E2"
	'<aguid id="17A58F67-F70F-4014-AB44-9C62156F692C" objclass="VCheck.CBusy" type="interface">
	Friend Const CBusyInterfaceId As String = "17A58F67-F70F-4014-AB44-9C62156F692C"
	'********* component classids & event/interface ids *********
	'<aguid id="cc15ff0e-55d3-4d84-95a8-c087b3799583" objclass="VCheck.enuMousePointers" type="enum"></aguid>
	Friend Const enuMousePointers_GUID As String = "CC15FF0E-55D3-4D84-95A8-C087B3799583"
	'********* component classids & event/interface ids *********
	'<aguid id="c1a200e7-5883-4d42-82d8-81da080feede" objclass="VCheck.INSMouseCB" type="class" interface="INSMouseCB">
	Friend Const INSMouseCBGUID As String = "C1A200E7-5883-4D42-82D8-81DA080FEEDE"
	'<aguid id="292e7a23-bb2f-4d06-8219-1369093bfb4c" objclass="VCheck.INSMouse" type="class" interface="INSMouse">
	Friend Const INSMouseGUID As String = "292E7A23-BB2F-4D06-8219-1369093BFB4C"
	'<aguid id="cfd37f16-de29-4c84-8689-199d63262ded" objclass="VCheck.IINSMouseForm" type="class" interface="IINSMouseForm">
	Friend Const INSMouseFormGUID As String = "CFD37F16-DE29-4C84-8689-199D63262DED"
	'********* component classids & event/interface ids *********
	'<aguid id="1f6c90bf-470a-4b44-8fae-45b6df431ccb" objclass="VCheck.IOTProcessStatus" type="class" interface="IOTProcessStatus">
	Friend Const IOTProcessStatusGUID As String = "1F6C90BF-470A-4B44-8FAE-45B6DF431CCB"
	'********* component classids & event/interface ids *********
	'<aguid id="620a4b9f-998d-4bd4-a979-87e6c87f2fdf" objclass="VCheck.enuOSVersion" type="enum"></aguid>
	Friend Const enuOSVersion_GUID As String = "620A4B9F-998D-4BD4-A979-87E6C87F2FDF"
	'<aguid id="D976255B-6B78-4D70-B491-6C1B92137169" objclass="VCheck.ListItem" type="class">
	Friend Const ListItem_GUID As String = "D976255B-6B78-4D70-B491-6C1B92137169"
	'********* component classids & event/interface ids *********
	'<aguid id="6D6D8546-6B2C-4866-9416-E10504868079" objclass="enuLineStyle" type="enum"></aguid>
	Friend Const enuLineStyle_GUID As String = "6D6D8546-6B2C-4866-9416-E10504868079"
	'********* component classids & event/interface ids *********
	'<aguid id="378B8F8E-453B-4C62-9FE9-78D3440A873E" objclass="VCheck.frmMsgBox" type="class" interface="IfrmMsgBox" event="IfrmMsgBoxEvent">
	Friend Const frmMsgBoxClassID As String = "378B8F8E-453B-4C62-9FE9-78D3440A873E"
	'<aguid id="D54BDD00-09C9-46B9-BB9D-AB2F257826AA" objclass="VCheck.frmMsgBox" type="interface">
	Friend Const frmMsgBoxInterfaceID As String = "D54BDD00-09C9-46B9-BB9D-AB2F257826AA"
	'<aguid id="110EED87-1177-4324-B6CD-640A0886F1CC" objclass="VCheck.frmMsgBox" type="event">
	Friend Const frmMsgBoxEventID As String = "110EED87-1177-4324-B6CD-640A0886F1CC"
	'********* component classids & event/interface ids *********
End Module
