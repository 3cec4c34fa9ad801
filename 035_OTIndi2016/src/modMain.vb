' Shared module for the indicator library. It holds project identity constants, a public security
' object, and a private cache used to fetch close prices by symbol, country and exchange. Three
' overloads copy Single, Integer and Date arrays into new arrays. The rest declares entry points
' in the native OTIndi2016.dll. Each takes Single or Integer buffers by reference, plus period
' arguments and a record count, and returns an Integer.
Option Explicit On
Option Strict On

Imports DrasaDex
Imports OTUtility2016

Module modMain

#Region " Project Identifiers "

	Friend Const PROJECT_NAME As String = "Indicator Library"
	Friend Const PROJECT_NAME_SHORT As String = "Indi"
	Friend Const PROJECT_NAMESPACE As String = "OTIndi2016"
    ' Visual studio 2017
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\Indicators.snk"

#End Region

#Region " System Interfaces "

	''' <summary>
	''' Public module field with no initializer, so it stays Nothing until something assigns it.
	''' </summary>
	Public goSecurity As CSecurity

#End Region

#Region " Private Decs "

	''' <summary>
	''' Created once when the module is first used and shared by every GetClose call for the life of
	''' the process, so whatever it caches persists across indicators.
	''' </summary>
	Private moDataArraysCache As New CCustomDataCache

#End Region

	''' <summary>
	''' Returns Nothing for Nothing input, and otherwise a new array of the same length. Single is a
	''' value type, so the copy shares no element storage with afData. An empty array yields a new
	''' empty array, because afTemp(-1) declares zero elements.
	''' </summary>
	Public Function CopyArray(ByVal afData() As Single) As Single()

		If (afData Is Nothing) Then

			Return Nothing

		Else

			' VB upper bounds are inclusive, so a Length of 5 gives afTemp(4), with indices 0 to
			' 4.
			Dim afTemp(afData.Length - 1) As Single

			Array.Copy(afData, afTemp, afData.Length)

			Return afTemp

		End If

	End Function

	''' <summary>
	''' Same contract as the Single overload: Nothing in gives Nothing out, and any other array,
	''' including an empty one, comes back as an independent copy.
	''' </summary>
	Public Function CopyArray(ByVal anData() As Integer) As Integer()

		If (anData Is Nothing) Then

			Return Nothing

		Else

			Dim anTemp(anData.Length - 1) As Integer

			Array.Copy(anData, anTemp, anData.Length)

			Return anTemp

		End If

	End Function

	''' <summary>
	''' Date is also a value type, so the copied elements are independent of adData.
	''' </summary>
	Public Function CopyArray(ByVal adData() As Date) As Date()

		If (adData Is Nothing) Then

			Return Nothing

		Else

			Dim adTemp(adData.Length - 1) As Date

			Array.Copy(adData, adTemp, adData.Length)

			Return adTemp

		End If

	End Function

#Region " Calculation Functions "

	''' <summary>
	''' Delegates to the module's single cache with enuSymbolTypeInvalid and the close field. It
	''' returns whatever array the cache produces for that symbol, country and exchange, and passes
	''' oMainDP straight through.
	''' </summary>
	Public Function GetClose(ByVal oMainDP As CNSDPBase, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String) As Single()

		Return moDataArraysCache.GetData(oMainDP, sSymbol, sCountry, sExchange, enuSymbolType.enuSymbolTypeInvalid, CCustomDataCache.enuField.fldClose)

	End Function

#End Region

#Region " From INDI.dll - C++ "

	''' <summary>
	''' Each ByRef Single parameter passes the address of one Single. Given the first element of an
	''' array, the native routine receives a pointer into the contiguous block. No array length
	''' crosses the boundary, so lNumRec is the only count it gets.
	''' </summary>
	Friend Declare Function indAccumDistCPP Lib "OTIndi2016.dll" Alias "indAccumDist" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByRef afVolume As Single, ByRef afAccumDist As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indADXCPP Lib "OTIndi2016.dll" Alias "indADX" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afAccumDist As Single, ByRef afPlusDIp As Single, ByRef afMinusDIp As Single, ByRef afADXR As Single, ByVal lNumRec As Integer) As Integer

	''' <summary>
	''' indBearPower and indBullPower take a moving-average array in place of a period count.
	''' </summary>
	Friend Declare Function indBearPowerCPP Lib "OTIndi2016.dll" Alias "indBearPower" (ByRef afLow As Single, ByRef afExpMovAvg As Single, ByRef afBearPower As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indBullPowerCPP Lib "OTIndi2016.dll" Alias "indBullPower" (ByRef afHigh As Single, ByRef afExpMovAvg As Single, ByRef afBullPower As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indCCICPP Lib "OTIndi2016.dll" Alias "indCci" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afCCI As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indCCINirvanaCPP Lib "OTIndi2016.dll" Alias "indCciNirvana" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afCCI As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indChaikinOscCPP Lib "OTIndi2016.dll" Alias "indChaikinOsc" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByRef afVolume As Single, ByRef afChaikinOsc As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indExpMovAvgCPP Lib "OTIndi2016.dll" Alias "indExpMovAvg" (ByRef afHigh As Single, ByVal lPeriod As Integer, ByRef afExpMovAvg As Single, ByVal lNumRec As Integer) As Integer

	''' <summary>
	''' Two period arguments come before the single output pointer, and their order decides which
	''' period the native code reads as which.
	''' </summary>
	Friend Declare Function indMacdCPP Lib "OTIndi2016.dll" Alias "indMacd" (ByRef afHigh As Single, ByVal nPeriod1 As Integer, ByVal nPeriod2 As Integer, ByRef afMACD As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indMomentumCPP Lib "OTIndi2016.dll" Alias "indMomentum" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afMomentum As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indMoneyFlowIndexCPP Lib "OTIndi2016.dll" Alias "indMoneyFlowIndex" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByRef afVolume As Single, ByVal nPeriods As Integer, ByRef afMOneyFlowIndex As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indNegVolIndexCPP Lib "OTIndi2016.dll" Alias "indNegVolIndex" (ByRef afClose As Single, ByRef afVolume As Single, ByRef afNegVolIndex As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indPosVolIndexCPP Lib "OTIndi2016.dll" Alias "indPosVolIndex" (ByRef afClose As Single, ByRef afVolume As Single, ByRef afPosVolIndex As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indOnBalanceVolCPP Lib "OTIndi2016.dll" Alias "indOnBalanceVol" (ByRef afClose As Single, ByRef afVolume As Single, ByRef afOnBalanceVol As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indPriceRateOfChangeCPP Lib "OTIndi2016.dll" Alias "indPriceRateOfChange" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afPriceRateOfChange As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indRelStrengthIndexCPP Lib "OTIndi2016.dll" Alias "indRelStrengthIndex" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afRelStrengthIndex As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indSimpleMovAvgCPP Lib "OTIndi2016.dll" Alias "indSimpleMovAvg" (ByRef afHigh As Single, ByVal lPeriod As Integer, ByRef afMovAvg As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indStdErrRegCPP Lib "OTIndi2016.dll" Alias "indStdErrReg" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afStdErrReg As Single, ByVal lNumRec As Integer) As Integer

	''' <summary>
	''' Three period arguments come before two output pointers, so this call fills two buffers from
	''' the same high, low and close inputs.
	''' </summary>
	Friend Declare Function indStochasticCPP Lib "OTIndi2016.dll" Alias "indStochastic" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nKPeriods As Integer, ByVal nKSlowingPeriods As Integer, ByVal nDPeriods As Integer, ByRef afPercK As Single, ByRef afPercD As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indTrixCPP Lib "OTIndi2016.dll" Alias "indTrix" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afTrix As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indTrixMomentumCPP Lib "OTIndi2016.dll" Alias "indTrixMomentum" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afTrixMomentum As Single, ByVal lNumRec As Integer) As Integer

	''' <summary>
	''' lNumRec is not last here. nType follows it, so the argument order differs from the other
	''' declarations.
	''' </summary>
	Friend Declare Function indVolAccumulationCPP Lib "OTIndi2016.dll" Alias "indVolAccumulation" (ByRef afOpen As Single, ByRef afClose As Single, ByRef afHigh As Single, ByRef afLow As Single, ByRef afVolume As Single, ByVal nPeriods As Integer, ByRef afVolAccumulation As Single, ByVal lNumRec As Integer, ByVal nType As Integer) As Integer

	Friend Declare Function indVolOscCPP Lib "OTIndi2016.dll" Alias "indVolOsc" (ByRef afVolume As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afVolOsc As Single, ByVal lNumRec As Integer) As Integer

	Friend Declare Function indWeightedMovAvgCPP Lib "OTIndi2016.dll" Alias "indWeightedMovAvg" (ByRef afHigh As Single, ByVal lPeriod As Integer, ByRef afWeightedMovAvg As Single, ByVal lNumRec As Integer) As Integer

	''' <summary>
	''' The output parameter is named afExpMovAvg although the entry point is indWILLR. Marshalling
	''' matches arguments by position, so the name has no effect.
	''' </summary>
	Friend Declare Function indWILLRCPP Lib "OTIndi2016.dll" Alias "indWILLR" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afExpMovAvg As Single, ByVal lNumRec As Integer) As Integer

	''' <summary>
	''' anPeaks and anValleys are Integer buffers rather than Single, and fScalePercent is passed by
	''' value as a Single.
	''' </summary>
	Friend Declare Function indZigZagOldCPP Lib "OTIndi2016.dll" Alias "indZigZagOld" (ByRef afHigh As Single, ByRef afLow As Single, ByVal fScalePercent As Single, ByRef anPeaks As Integer, ByRef anValleys As Integer, ByVal lNumRec As Integer) As Integer

#End Region

End Module
