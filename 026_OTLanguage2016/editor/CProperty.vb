' Describes one language function for the editor and the formula builder: its short name, the
' ProgId of the indicator behind it, its category, arguments, description, the series it reads
' and which side(s) it serves.
<AttributeUsage(AttributeTargets.Method Or AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
Public Class CProperty
    Inherits Attribute

    Public Enum enuLongsShorts
        None = 0
        NotSet = None
        eNeither = None
        eLNS_None = None
        Longs = 1
        [Long] = Longs
        eLong = Longs
        eLongs = Longs
        enuLong = Longs
        eLNS_Longs = Longs
        LongOnly = Longs
        longBuyOnly = Longs
        cpPlotTypeLongs = Longs
        Shorts = 2
        [Short] = Shorts
        eShort = Shorts
        eShorts = Shorts
        enuShort = Shorts
        eLNS_Shorts = Shorts
        shortSellOnly = Shorts
        swShortOnly = Shorts
        ltProperty_Short = Shorts
        cpPlotTypeShorts = Shorts
        Both = 3
        eBoth = Both
        cpPlotTypeBoth = Both
        eitherLongOrShort = Both
        eLNS_Mids = 4
        LONG_CLOSE = 5
        SHORT_CLOSE = 6
        Crosses = 7
        eGlobal = 8
        MediumDescription = 9
        Txt = 10
    End Enum

    Public ReadOnly Name As String
    Public ReadOnly ProgId As String
    Public ReadOnly Category As String
    Public ReadOnly Arguments As String
    Public ReadOnly Description As String
    Public ReadOnly Series As String
    Public ReadOnly LongsShorts As enuLongsShorts
    Public ReadOnly [Namespace] As String

    Public Sub New(ByVal sName As String, Optional ByVal sProgId As String = "", Optional ByVal sCategory As String = "", Optional ByVal sArguments As String = "", Optional ByVal sDescription As String = "", Optional ByVal sSeries As String = "", Optional ByVal nLongsShorts As enuLongsShorts = enuLongsShorts.Both, Optional ByVal sNamespace As String = "")
        Name = sName : ProgId = sProgId : Category = sCategory : Arguments = sArguments
        Description = sDescription : Series = sSeries : LongsShorts = nLongsShorts : [Namespace] = sNamespace
    End Sub
End Class

' Marks a member as a function of the formula language (listed by the editor and the builder).
<AttributeUsage(AttributeTargets.Method Or AttributeTargets.Property Or AttributeTargets.Field, AllowMultiple:=False)>
Public Class COTLanguageFunctions
    Inherits Attribute
End Class

Namespace Enums
    ' Who opens the formula builder; decides which language functions it offers.
    Public Enum UserType
        Standard
        Technical
        Indicator
        OmniPilot
        OptionTool
        TERMFILTER
        utProfitview
    End Enum
End Namespace
