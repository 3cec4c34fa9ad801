' Text format flags combined with Or, where the names equal to 0 are defaults that add no bit.
Imports System.Runtime.InteropServices

<Guid("27B3E1B3-382F-4D9B-A332-F7D978ADCA07")>
Public Enum enuTextFormat
    ''' <summary>
    ''' Composite members equal their parts: LeftBottom 8 is Left Or Bottom, RightBottom 10 is Right
    ''' Or Bottom, and Center 5 is HCenter 1 Or VCenter 4.
    ''' </summary>
    enuTextFormatLeftTop = 0
    enuTextFormatLeftBottom = 8
    enuTextFormatLeft = 0
    enuTextFormatTop = 0
    enuTextFormatRightTop = 2
    enuTextFormatRightBottom = 10
    enuTextFormatRight = 2
    enuTextFormatBottom = 8
    enuTextFormatHCenter = 1
    enuTextFormatVCenter = 4
    enuTextFormatCenter = 5
    ''' <summary>
    ''' From here on, values are single bits from 16 to 262144 that can be added to any alignment.
    ''' </summary>
    enuTextFormatWordBreak = 16
    enuTextFormatSingleLine = 32
    enuTextFormatExpandTabs = 64
    enuTextFormatTabStop = 128
    enuTextFormatNoClip = 256
    enuTextFormatExternalLeading = 512
    enuTextFormatCalcRect = 1024
    enuTextFormatNoPrefix = 2048
    enuTextFormatPathEllipsis = 16384
    enuTextFormatEndEllipsis = 32768
    enuTextFormatWordEllipsis = 262144
End Enum
