Option Explicit On
Option Strict On

''' <summary>
''' Fixed identifiers for the library's classes and interfaces. Each ClassId and InterfaceId pair
''' belongs to one class.
''' </summary>
Module modGUIDs

#Region " Assembly Instancing GUID "

	'The manifestation ID is what appears in the system registry. A GUID
	'makes this ID unique. If someone uses your library, but does a reference
	'to another indicator", One ID will be System wide. Users of your client
	'systems, to see your System name in the clients user interface must be
	'registered with the system. When this happens, the ID is written to the
	'Windows registry.
	Friend Const ASSEMBLY_GUID As String = "E5B8C717-302A-437E-8E43-4688DCD54B15"

#End Region

#Region " Interface CSI Class IDs "

	''' <summary>
	''' Every value in this module must stay unique. Once an ID has been written to the registry,
	''' changing it leaves clients holding the old value unable to match it.
	''' </summary>
	Friend Const CNSIndicatorMainClassId As String = "CA2328C2-9805-4635-816D-957D96E6AE7E"
	Friend Const CNSIndicatorMainInterfaceId As String = "4193B439-D607-4AD0-9D6A-773709AFD033"

	'Indicator library
	Friend Const CIndicatorLibClassId As String = "89C23C17-B38F-4E6A-9765-8D4B273628EC"
	Friend Const CIndicatorLibInterfaceId As String = "99933DC8-52E1-4097-9460-9D1E4DB916B2"

	'DataPoint classes
	Friend Const CCalc_DPCOTDataClassId As String = "49064D18-CE39-4A30-BE83-23CD01D2323F"
	Friend Const CCalc_DPCOTDataInterfaceId As String = "1F3E8B7A-089F-4DAF-95D3-BAAF365DF748"

	Friend Const CCalc_DPMedianClassId As String = "0A781CC2-ADD0-4C78-A0CD-D42216E2956E"
	Friend Const CCalc_DPMedianInterfaceId As String = "8F058F55-9D0F-4F5D-BF1E-BE82645D17EE"

	Friend Const CCalc_DPSWLevelsClassId As String = "75CB7A74-70C7-44CD-9C31-2176F87CA812"
	Friend Const CCalc_DPSWLevelsInterfaceId As String = "E9C692B9-F169-44A6-B09C-BBBFD733CA3F"

	Friend Const CCalc_DPTrendLinesClassId As String = "9AE80CD8-11AD-4B49-827C-F6CC70770659"
	Friend Const CCalc_DPTrendLinesInterfaceId As String = "4C465E55-5F86-4E2A-85DE-08CCC1F16228"

	Friend Const CCalc_DPVolatilityClassId As String = "16FC3D60-D0AE-45DC-BF84-ECAC30168DF1"
	Friend Const CCalc_DPVolatilityInterfaceId As String = "3B920981-3936-4A9B-A79F-9B19EBF71F16"

	Friend Const CCalc_DPZigZagsClassId As String = "B0CC6927-757D-4DAA-9252-A188015122D6"
	Friend Const CCalc_DPZigZagsInterfaceId As String = "9E9BE894-9902-4D44-A563-E66CA5A50E66"

	'Seasonality Module
    Friend Const CCalc_SeasonalityModuleClassId As String = "62E656A2-5A57-49C2-A840-A8A6C05E602A"
    Friend Const CCalc_SeasonalityModuleInterfaceId As String = "489A9ACE-1AB6-422D-AAB9-5E721DD80F16"

    'Dit myn nuwe class vir SMA

    Friend Const CCalc_SimpleMovAvgClassId As String = "904578CB-0D89-423C-83AD-E8C8E74FC795"
	Friend Const CCalc_SimpleMovAvgInterfaceId As String = "53A6B813-528E-4494-9690-AF9446A4C85C"

	'PointAndFigure
	Friend Const CCalc_PointAndFigureClassId As String = "4F26E3E4-1A44-44C7-97BA-C0CA30491F29"
	Friend Const CCalc_PointAndFigureInterfaceId As String = "5C724423-CD9D-4A08-B3AC-95AA4653A74E"

	'Equity Curve
	Friend Const CCalc_EquityCurveClassId As String = "2E3F4D33-1F32-48F8-A635-8B6D0F3C65E1"
	Friend Const CCalc_EquityCurveInterfaceId As String = "C14B99CC-4BA9-462F-835C-171AABF0C458"

	'Option PL Curves
	Friend Const CCalc_OptionPLCurvesClassId As String = "791AF7C4-1E99-49B9-B90B-83E2C708158D"
	Friend Const CCalc_OptionPLCurvesInterfaceId As String = "ACE15096-5A7A-4017-87E7-22D38C2D76EE"

	'Wilder Pivots
	Friend Const CCalc_WildersPivotsClassId As String = "8A290514-DA6F-4AE4-BAD5-AD8F0823F083"
	Friend Const CCalc_WildersPivotsInterfaceId As String = "C35B21E9-BB14-46ED-A03F-0B94E38E2865"

	'Dynamic Target
	Friend Const CCalc_DynamicTargetClassId As String = "574D3261-B081-4736-9370-3BBF0B52BD1A"
	Friend Const CCalc_DynamicTargetInterfaceId As String = "D16FA1DF-CD7B-4C3C-98FE-823FD8DDEDA2"

    '        Security class
    Friend Const CSecurityClassId As String = "9C212CBF-C684-4CF6-A873-C5311C8A1C2E"
	Friend Const CSecurityInterfaceId As String = "E3B96C55-BFC5-4DA7-BD90-70353E30B6FA"
	''' <summary>
	''' This class carries a third identifier besides its class and interface IDs.
	''' </summary>
	Friend Const CSecurityEventID As String = "0968D3AD-5B10-45E4-952F-9CAA9929CFBB"

#End Region

End Module
