' Holds pair-trading settings as plain public fields with no logic or validation, so callers read
' and write each field directly.
Option Explicit On

Imports DrasaDex
Imports OTUtility2016

Public Class PairTraderSettings

   Public nRatioMethod As enuSymPairRatioMethod

	Public bUseDetrend As Boolean

	Public nDetrendPeriod As Integer

	Public nSpreadRatioLookback As Integer

	Public nRatioType As enuPairRatioDateType

	Public dRatioDate As Date

	Public nCorrEndDateType As enuCorrEndDateType
	
	''' <summary>
	''' Gives the choices stored in nCorrEndDateType. The names are kept as they are declared.
	''' </summary>
	Enum enuCorrEndDateType
		BacketestEnd
		Float
		Current
	End Enum

	Public bUseMinCorr As Boolean

	Public nCorrPeriod As Integer

	Public nCorrSegment As Integer

	Public dCorrEndDateFloat As Date

	Public oPeriod As CPeriod

	Public nMaxpairs As Integer

	Public nCorrlimit As Integer

	Public sBetarefSymbol As String

	Public nMaxLotSize As Integer

	Public bCorrNormalized As Boolean

	Public bCorrAbsolute As Boolean

End Class
