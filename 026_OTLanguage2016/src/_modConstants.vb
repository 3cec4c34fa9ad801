''' <summary>
''' Declares public string constants, each a fixed name ending in "2016", for use anywhere in this
''' assembly and by assemblies that reference it. Some constant names differ from their values:
''' gsMarketProfile holds "OTMoneyZone2016" and gsVWAP holds "OTProfitBands2016", so check the
''' value, not the name. Because these are Const, compilers copy the values into the code that uses
''' them, so changing a value means rebuilding the assemblies that reference it. The module is
''' marked not CLS-compliant because a public identifier starting with an underscore breaks the CLS
''' naming rules.
''' </summary>
<CLSCompliant(False)> _
Public Module _modConstants
    Public Const gsIndicatorLib As String = "OTIndi2016"
    Public Const gsGMMA As String = "OTGMMA2016"
    Public Const gsPRING As String = "OTPring2016"
    Public Const gsTrendBreak As String = "OTTrendBreak2016"
    Public Const gsFVE As String = "OTFVE2016"
    Public Const gsDarvas As String = "OTDBox2016"
    Public Const gsTradability As String = "TradabilityIndex2016"
    Public Const gsVolumeSys As String = "OTVolumeSystems2016"
    Public Const gsARMSupport As String = "OTARMSupport2016"
    Public Const gsWoodiesCCI As String = "OTWoodiesCCI2016"
    Public Const gsCamPivot As String = "OTCamPivot2016"
    Public Const gsTURTLE As String = "OTTurtle2016"
    Public Const gsWaveTrader As String = "OTWaveTrader2016"
    Public Const gsSeasonalityModule As String = "OTSeasonalityModule2016"
    Public Const gsSeasonalityModuleTwo As String = "OTSeasonalityModuleTwo2016"
    Public Const gsHurstCycleTrader As String = "OTHurstCycleTrader2016"
    Public Const gsMarketProfile As String = "OTMoneyZone2016"
    Public Const gsMoneyZoneTwo As String = "OTMoneyZoneTwo2016"
    Public Const gsVolumeSystemsTwo As String = "OTVolumeSystemsTwo2016"
    Public Const gsGuppyTwo As String = "OTGuppyTwo2016"
    Public Const gsPairTrader As String = "OTPairTrader2016"
    Public Const gsDynamicTarget As String = "OTDynamicTarget2016"
    Public Const gsVWAP As String = "OTProfitBands2016"
    Public Const gsOptionModuleTwo As String = "OTOptionSupportTwo2016"
    Public Const gsAdvancedCycleTrader As String = "OTAdvancedCycleTrader2016"
    Public Const gsTopGunTraining As String = "OTTopGunTraining2016"
    Public Const gsOTUPatterns101 As String = "OTOTUPatterns1012016"

    Public Const gsGapTrader As String = "OTGapTrader2016"
    Public Const gsIntrinsicTrend As String = "OTIntrinsicTrend2016"
    Public Const gsIchiCloud As String = "OTIchiCloud2016"
    Public Const gsSnapAnalyzer As String = "OTSnapAnalyzer2016"
    Public Const gsAdvancedCycleTraderTwo As String = "OTAdvancedCycleTraderTwo2016"
    Public Const gsRS1 As String = "OTRS12016"
    Public Const gsSecretSauce As String = "OTSecretSauce2016"
    Public Const gsFibonacciTrader As String = "OTFibonacciTrader2016"
    Public Const gsMoneyZoneThree As String = "OTMoneyZoneThree2016"
    Public Const gsTradeScope As String = "OTTradeScope2016"
    Public Const gsMVX15 As String = "OTMVX152016"
    Public Const gsUltimateIndicatorSuite As String = "OTUltimateIndicatorSuite2016"
End Module
