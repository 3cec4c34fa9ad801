Option Explicit On

' Property ids the Fibonacci settings dialog (014 frmFibonacciSet) reads and writes through IOTGraph.Get/SetProperties;
' the values are those of the Fibonacci retracement tool (enuFibonacciRetracementsProp) and of enuTrendlineProp/enuGraphProp.
Public Enum ePropertyID As Short
    ''' <summary>
    ''' The first four reuse members of enuTrendlineProp and enuGraphProp, so the dialog addresses
    ''' those shared properties with the same ids; their values must fit a Short.
    ''' </summary>
    epidLineStyle = enuTrendlineProp.enuLinePropStyle
    epidLineWidth = enuTrendlineProp.enuLinePropWidth
    epidFibonacciBaseLineColor = enuTrendlineProp.enuLinePropColor
    epidDrawLineOnAllTimeframes = enuGraphProp.enuGraphPropShowAcrossAllTimeframes
    ''' <summary>
    ''' The ExtendLine ids are 50 and 51; 52 to 55 are not used here and the level ids start at 56.
    ''' </summary>
    epidFibonacciExtendLineToLastBar = 50
    epidFibonacciExtendLineBardCount = 51
    ''' <summary>
    ''' The ten levels sit in blocks of ten: level k is enabled at 55 + k, pct at 65 + k and color
    ''' at 75 + k, so level 3 uses 58, 68 and 78.
    ''' </summary>
    epidFibonacciLevel1enabled = 56
    epidFibonacciLevel2enabled = 57
    epidFibonacciLevel3enabled = 58
    epidFibonacciLevel4enabled = 59
    epidFibonacciLevel5enabled = 60
    epidFibonacciLevel6enabled = 61
    epidFibonacciLevel7enabled = 62
    epidFibonacciLevel8enabled = 63
    epidFibonacciLevel9enabled = 64
    epidFibonacciLevel10enabled = 65
    epidFibonacciLevel1pct = 66
    epidFibonacciLevel2pct = 67
    epidFibonacciLevel3pct = 68
    epidFibonacciLevel4pct = 69
    epidFibonacciLevel5pct = 70
    epidFibonacciLevel6pct = 71
    epidFibonacciLevel7pct = 72
    epidFibonacciLevel8pct = 73
    epidFibonacciLevel9pct = 74
    epidFibonacciLevel10pct = 75
    epidFibonacciLevel1color = 76
    epidFibonacciLevel2color = 77
    epidFibonacciLevel3color = 78
    epidFibonacciLevel4color = 79
    epidFibonacciLevel5color = 80
    epidFibonacciLevel6color = 81
    epidFibonacciLevel7color = 82
    epidFibonacciLevel8color = 83
    epidFibonacciLevel9color = 84
    epidFibonacciLevel10color = 85
    epidFibonacciDrawBaseLine = 86
    epidFibonacciDrawLabels = 87
End Enum
