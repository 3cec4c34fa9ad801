' Holds module-wide constants for the version checker: product identity strings, relative paths
' for the clean INI, clean log and error log, a registry key prefix, INI section names and a
' line-style enumeration. Option Strict Off permits implicit narrowing conversions in this file.
Option Strict Off
Option Explicit On

Module modConstants
	
	Public Const PRODUCT_VERSION_FULL As String = "22.3.26.0"
	Public Const PRODUCTEXENAME As String = "OT2012"
	Public Const PRODUCT As String = "OmniTrader"
	Public Const PRODUCT_NAME_FULL_SHORT As String = "VCheck"
	
	''' <summary>
	''' These paths have no drive or leading separator, so they resolve against whatever base folder
	''' they are joined to.
	''' </summary>
	Public Const CLEAN_INI As String = "Database\otcln.ini"
	Public Const CLEAN_LOG As String = "otclnlog.txt"
	Public Const SECT_GENERAL As String = "GENERAL"
	
	'VCHECK LOG FILE
	Public Const ERROR_LOG As String = "Logs\VCheck.log"
	Public Const LIMITLOGSIZE As Integer = 30000
	
	'public const for the registry
	Public Const REG_APP_PATH As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\"
	
	'public const for the ini file section to use
	Public Const INI_SECT_PROD As String = "OTDIR"
	Public Const INI_SECT_PRODDLLS As String = "OTDIRDlls"
	Public Const INI_SECT_PLUGINS As String = "PLUGINS"
	
	Public Const INI_SECT_SYS As String = "WINSYSDIR"
	Public Const INI_SECT_ADO As String = "MSADO"
	Public Const INI_SECT_DAO As String = "MSDAO"
	Public Const INI_SECT_WIN As String = "WINDIR"
	Public Const INI_SECT_TEMP As String = "TEMPDIR"
	Public Const INI_SECT_ROOT As String = "ROOTDIR"
	Public Const INI_SECT_SYSADO As String = "SYSADO"
	Public Const INI_SECT_REG As String = "REG"
	Public Const INI_SECT_REGVER As String = "REGVER"
	
	''' <summary>
	''' The fixed GUID keeps the enum's identity stable when it is exposed to COM.
	''' </summary>
	<System.Runtime.InteropServices.Guid("6D6D8546-6B2C-4866-9416-E10504868079")> _
	Public Enum enuLineStyle
		''' <summary>
		''' The values are explicit, so stored numbers keep their meaning if members are reordered.
		''' </summary>
		enuLineStyleSolid = 0
		enuLineStyleDash = 1
		enuLineStyleDot = 2
		enuLineStyleDashDot = 3
		enuLineStyleDashDotDot = 4
	End Enum
	
End Module
