Option Explicit On

Imports DrasaDex

' A bar period: periodicity and compression, the base period a calculated chart style
' (Heikin Ashi, Point & Figure, Renko, Kagi, Three Line Break) is built from, and its names.
' The Shared members map periods to column-name prefixes and descriptions and back.
<ComClass(CPeriodClassId, CPeriodInterfaceId)>
Public Class CPeriod
    Implements IPeriod, IComparable

    Public Enum enuCPeriodDescription
        Compact
        [Short]
        XShort
    End Enum

    ''' <summary>
    ''' One row of the unit table: the periodicity, its singular and plural names, its short name,
    ''' and the code used in column prefixes.
    ''' </summary>
    Private Structure TypeUnit
        Dim nPeriodicity As enuPeriodicity
        Dim sOne As String
        Dim sMany As String
        Dim sShort As String
        Dim sCode As String
    End Structure

    ''' <summary>
    ''' Order matters, because FindUnit and both branches of GetTimeframe take the first match in
    ''' this order.
    ''' </summary>
    Private Shared ReadOnly matUnits() As TypeUnit = {
        Unit(enuPeriodicity.enuPeriodThreeLineBreak, "Three Line Break", "Three Line Break", "TLB", "TLB"),
        Unit(enuPeriodicity.enuPeriodPointAndFigure, "Point & Figure", "Point & Figure", "P&F", "PF"),
        Unit(enuPeriodicity.enuPeriodHeikinAshi, "Heikin Ashi", "Heikin Ashi", "HA", "HA"),
        Unit(enuPeriodicity.enuPeriodRenko, "Renko", "Renko", "Renko", "RE"),
        Unit(enuPeriodicity.enuPeriodKagi, "Kagi", "Kagi", "Kagi", "K"),
        Unit(enuPeriodicity.enuPeriodMonthly, "Monthly", "Months", "Month", "MO"),
        Unit(enuPeriodicity.enuPeriodRange, "Range", "Range", "Rng", "R"),
        Unit(enuPeriodicity.enuPeriodVolume, "Volume", "Volume", "Vol", "V"),
        Unit(enuPeriodicity.enuPeriodTicks, "Tick", "Ticks", "Tick", "T"),
        Unit(enuPeriodicity.enuPeriodMinutes, "Minute", "Minutes", "Min", "M"),
        Unit(enuPeriodicity.enuPeriodDaily, "Daily", "Days", "Day", "D"),
        Unit(enuPeriodicity.enuPeriodWeekly, "Weekly", "Weeks", "Week", "W"),
        Unit(enuPeriodicity.enuPeriodQuarterly, "Quarterly", "Quarters", "Quarter", "Q"),
        Unit(enuPeriodicity.enuPeriodYearly, "Yearly", "Years", "Year", "Y")}

    Private mnPeriodicity As enuPeriodicity
    Private mnCompression As Short
    Private mnBasePeriodicity As enuPeriodicity
    Private mnBaseCompression As Short
    ''' <summary>
    ''' Free text of a chart style, such as the "5" in "Renko 5 (Daily)". Initialize never leaves it
    ''' Nothing.
    ''' </summary>
    Private msParameters As String
    ''' <summary>
    ''' Initialize computes these; the properties may override them. The TL fields stay Nothing
    ''' until set, and while they do, the TL properties derive their text from the plain ones.
    ''' </summary>
    Private msDescription, msDescriptionTL, msShort, msShortTL, msXShort, msXShortTL As String
    Private mnNumBarsToLoad As Integer

    Public Sub New()
        ' The default is a daily period with compression 1.
        Me.New(enuPeriodicity.enuPeriodDaily, 1)
    End Sub

    Public Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Me.New(nPeriodicity, nCompression, nPeriodicity, nCompression, String.Empty)
    End Sub

    Public Sub New(ByVal oPeriod As CPeriod)
        ' Copies period, base, parameters and NumBarsToLoad. Initialize recomputes the
        ' descriptions, so overridden descriptions are not carried over, and only Clone copies the
        ' analysis settings.
        Me.New(oPeriod.Periodicity, oPeriod.Compression, oPeriod.BasePeriodicity, oPeriod.BaseCompression, oPeriod.Parameters)
        mnNumBarsToLoad = oPeriod.NumBarsToLoad
    End Sub

    Public Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nBasePeriodicity As enuPeriodicity, ByVal nBaseCompression As Short, ByVal sParameters As String)
        Initialize(nPeriodicity, nCompression, nBasePeriodicity, nBaseCompression, sParameters)
    End Sub

    ' Sets the period and its descriptions anew.
    Public Sub Initialize(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nBasePeriodicity As enuPeriodicity, ByVal nBaseCompression As Short, ByVal sParameters As String)
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        mnBasePeriodicity = nBasePeriodicity
        mnBaseCompression = nBaseCompression
        ' A Nothing parameter string becomes empty, so Describe can read Length without a check.
        msParameters = If(sParameters, String.Empty)
        ' The descriptions are computed only after every field is set, because Describe reads
        ' those fields.
        msDescription = Describe(enuCPeriodDescription.Compact)
        msShort = Describe(enuCPeriodDescription.Short)
        msXShort = Describe(enuCPeriodDescription.XShort)
    End Sub

    Private Shared Function Unit(ByVal n As enuPeriodicity, ByVal sOne As String, ByVal sMany As String, ByVal sShort As String, ByVal sCode As String) As TypeUnit
        ' Builds a TypeUnit for the table initializer through the function's implicit return
        ' variable.
        Unit.nPeriodicity = n : Unit.sOne = sOne : Unit.sMany = sMany : Unit.sShort = sShort : Unit.sCode = sCode
    End Function

    Private Shared Function FindUnit(ByVal nPeriodicity As enuPeriodicity) As TypeUnit
        For Each tUnit As TypeUnit In matUnits
            If tUnit.nPeriodicity = nPeriodicity Then Return tUnit
        Next
        ' A periodicity missing from the table is named by its number and coded "P" plus that
        ' number, so descriptions and prefixes still come out.
        Return Unit(nPeriodicity, CStr(nPeriodicity), CStr(nPeriodicity), CStr(nPeriodicity), "P" & CInt(nPeriodicity))
    End Function

    ' A periodicity's name as the descriptions give it: "Daily", "Minute", "Renko".
    Public Shared Function PeriodicityName(ByVal nPeriodicity As enuPeriodicity) As String
        Return FindUnit(nPeriodicity).sOne
    End Function

    Private Shared Function IsCalculatedPeriodicity(ByVal nPeriodicity As enuPeriodicity) As Boolean
        ' Relies on the chart styles lying in one range of enuPeriodicity values, from HeikinAshi
        ' to ThreeLineBreak.
        Return nPeriodicity >= enuPeriodicity.enuPeriodHeikinAshi AndAlso nPeriodicity <= enuPeriodicity.enuPeriodThreeLineBreak
    End Function

    ' "15 Minutes", "Daily", "2 Weeks"; a chart style names its parameters and base: "Renko 5 (Daily)".
    Private Function Describe(ByVal nType As enuCPeriodDescription) As String
        If Calculated Then
            ' A chart style with no time-based base (New(nPeriodicity, nCompression) makes it its own base) names none
            Dim oBase As CPeriod = If(IsCalculatedPeriodicity(mnBasePeriodicity), Nothing, New CPeriod(mnBasePeriodicity, mnBaseCompression))
            ' Compact uses the style's full name and the other forms its short name, while the
            ' base describes itself in the same nType. Renko 5 on Daily 1 gives "Renko 5 (Daily)",
            ' "Renko 5 (Day)" and "Renko 5 (1D)".
            Dim sName As String = If(nType = enuCPeriodDescription.Compact, FindUnit(mnPeriodicity).sOne, FindUnit(mnPeriodicity).sShort)
            Return sName & If(msParameters.Length > 0, " " & msParameters, "") & If(oBase Is Nothing, "", " (" & oBase.Describe(nType) & ")")
        End If
        Dim tUnit As TypeUnit = FindUnit(mnPeriodicity)
        Select Case nType
            Case enuCPeriodDescription.XShort
                ' XShort always shows number and code: Minutes 15 gives "15M" and Daily 1 gives
                ' "1D".
                Return mnCompression & tUnit.sCode
            Case enuCPeriodDescription.Short
                ' Short drops a compression of 1 for time-based periods: Daily 1 gives "Day",
                ' while Minutes 15 gives "15 Min".
                Return If(mnCompression = 1 AndAlso TimeBased, "", mnCompression & " ") & tUnit.sShort
            Case Else
                ' A compression of 1 is named by the singular alone only for periodicities above
                ' Minutes in enum order, such as "Daily". Otherwise the number comes first, with
                ' the singular or plural: "1 Minute", "15 Minutes".
                If mnCompression = 1 AndAlso mnPeriodicity > enuPeriodicity.enuPeriodMinutes Then Return tUnit.sOne
                Return mnCompression & " " & If(mnCompression = 1, tUnit.sOne, tUnit.sMany)
        End Select
    End Function

    ' Reads a description written by Describe back into its period.
    Public Shared Function GetTimeframe(ByVal sText As String, ByVal nType As enuCPeriodDescription, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short, ByRef nBasePeriodicity As enuPeriodicity, ByRef nBaseCompression As Short, ByRef sParameters As String) As Boolean
        ' A "(" after the first character marks a chart style. The text inside is parsed first, by
        ' this same function, as the base.
        Dim nOpen As Integer = sText.IndexOf("("c)
        sParameters = String.Empty
        If nOpen > 0 Then
            Dim sHead As String = sText.Substring(0, nOpen).Trim
            ' The recursive call fills only the base outputs; passing Nothing for the rest
            ' discards them.
            If Not GetTimeframe(sText.Substring(nOpen + 1).TrimEnd(")"c, " "c), nType, nBasePeriodicity, nBaseCompression, Nothing, Nothing, Nothing) Then Return False
            For Each tUnit As TypeUnit In matUnits
                Dim sName As String = If(nType = enuCPeriodDescription.Compact, tUnit.sOne, tUnit.sShort)
                ' The head must start with a style's name in the form nType uses, and the rest of
                ' the head becomes the parameters. "Renko 5 (Daily)" gives Renko with compression
                ' 1 from the base, base Daily 1 and parameters "5".
                If IsCalculatedPeriodicity(tUnit.nPeriodicity) AndAlso sHead.StartsWith(sName, StringComparison.OrdinalIgnoreCase) Then
                    nPeriodicity = tUnit.nPeriodicity
                    nCompression = nBaseCompression
                    sParameters = sHead.Substring(sName.Length).Trim
                    Return True
                End If
            Next
            ' Text with "(" but no known style name before it fails.
            Return False
        End If
        Dim sRest As String = sText.Trim
        Dim nDigits As Integer = 0
        ' Leading digits are the compression, or 1 when there are none. A number beyond Short's
        ' range makes CShort throw an OverflowException.
        Do While nDigits < sRest.Length AndAlso Char.IsDigit(sRest(nDigits))
            nDigits += 1
        Loop
        Dim nValue As Short = If(nDigits > 0, CShort(sRest.Substring(0, nDigits)), 1S)
        sRest = sRest.Substring(nDigits).Trim
        For Each tUnit As TypeUnit In matUnits
            ' The rest matches any of a unit's four names without case, whatever nType says, so
            ' "15 Minutes", "15 Min" and "15M" all give Minutes 15. Chart styles are skipped here,
            ' so a style written without a "(" base fails.
            If Not IsCalculatedPeriodicity(tUnit.nPeriodicity) AndAlso Array.Exists({tUnit.sOne, tUnit.sMany, tUnit.sShort, tUnit.sCode}, Function(s) String.Compare(s, sRest, True) = 0) Then
                nPeriodicity = tUnit.nPeriodicity
                nCompression = nValue
                ' A plain period is its own base, as the two-argument constructor makes it.
                nBasePeriodicity = nPeriodicity
                nBaseCompression = nCompression
                Return True
            End If
        Next
        Return False
    End Function

    ' Column names of a period start with its code and compression: "D1SIG", "M15BARS".
    Public Shared Function FieldPrefix(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
        ' Minutes 15 gives "M15" and Daily 1 gives "D1"; DeductPrefix reverses this.
        Return FindUnit(nPeriodicity).sCode & nCompression
    End Function

    ' Splits "M15SIG" into minutes, 15 and "SIG"; False (and the name unchanged) when there is no prefix.
    Public Shared Function DeductPrefix(ByVal sField As String, Optional ByRef nPeriodicity As enuPeriodicity = 0, Optional ByRef nCompression As Short = 0, Optional ByRef sElement As String = Nothing) As Boolean
        Dim tBest As TypeUnit
        sElement = sField
        For Each tUnit As TypeUnit In matUnits
            ' Among the codes the name starts with, only a longer one can replace the current
            ' best, so the longest code followed by digits is kept.
            If sField.StartsWith(tUnit.sCode, StringComparison.OrdinalIgnoreCase) AndAlso (tBest.sCode Is Nothing OrElse tUnit.sCode.Length > tBest.sCode.Length) Then
                Dim nEnd As Integer = tUnit.sCode.Length
                Do While nEnd < sField.Length AndAlso Char.IsDigit(sField(nEnd))
                    nEnd += 1
                Loop
                ' A code counts only when 1 to 4 digits follow it and some element text remains.
                ' "M15SIG" gives Minutes, 15 and "SIG"; "D1" has nothing after its digits and
                ' "M12345X" has five digits, so neither finds a prefix.
                If nEnd > tUnit.sCode.Length AndAlso nEnd < sField.Length AndAlso nEnd - tUnit.sCode.Length <= 4 Then tBest = tUnit
            End If
        Next
        ' With no match, sElement stays the whole name and the period outputs keep their passed
        ' values.
        If tBest.sCode Is Nothing Then Return False
        Dim nDigits As Integer = 0
        ' The check above guarantees a non-digit after the digits, so this loop stops inside the
        ' string.
        Do While Char.IsDigit(sField(tBest.sCode.Length + nDigits))
            nDigits += 1
        Loop
        nPeriodicity = tBest.nPeriodicity
        nCompression = CShort(sField.Substring(tBest.sCode.Length, nDigits))
        sElement = sField.Substring(tBest.sCode.Length + nDigits)
        Return True
    End Function

    Public Shared Function IsTimeBased(ByVal nPeriodicity As enuPeriodicity) As Boolean
        ' These ranges rely on the order of enuPeriodicity values; Minutes falls inside both the
        ' time-based and the intraday range.
        Return nPeriodicity >= enuPeriodicity.enuPeriodMinutes AndAlso nPeriodicity <= enuPeriodicity.enuPeriodYearly
    End Function

    Public Shared Function IsNonTimeBased(ByVal nPeriodicity As enuPeriodicity) As Boolean
        Return nPeriodicity >= enuPeriodicity.enuPeriodHeikinAshi AndAlso nPeriodicity <= enuPeriodicity.enuPeriodTicks
    End Function

    Public Shared Function IsIntradayPeriodicity(ByVal nPeriodicity As enuPeriodicity) As Boolean
        Return nPeriodicity >= enuPeriodicity.enuPeriodRange AndAlso nPeriodicity <= enuPeriodicity.enuPeriodMinutes
    End Function

    ' Whether the vote line's analysis runs on this period.
    Public Property Analyze As Boolean = True

    Public ReadOnly Property Periodicity() As enuPeriodicity Implements IPeriod.Periodicity
        Get
            Return mnPeriodicity
        End Get
    End Property

    Public ReadOnly Property Compression() As Short Implements IPeriod.Compression
        Get
            Return mnCompression
        End Get
    End Property

    Public ReadOnly Property BasePeriodicity() As enuPeriodicity Implements IPeriod.BasePeriodicity
        Get
            Return mnBasePeriodicity
        End Get
    End Property

    Public ReadOnly Property BaseCompression() As Short Implements IPeriod.BaseCompression
        Get
            Return mnBaseCompression
        End Get
    End Property

    Public ReadOnly Property Intraday() As Boolean Implements IPeriod.Intraday
        Get
            ' A chart style is intraday when its base is: Renko on 5 Minutes is intraday, Renko on
            ' Daily is not.
            Return IsIntradayPeriodicity(If(Calculated, mnBasePeriodicity, mnPeriodicity))
        End Get
    End Property

    Public ReadOnly Property TimeBased() As Boolean Implements IPeriod.TimeBased
        Get
            ' Looks at the period itself, not its base, unlike Intraday.
            Return IsTimeBased(mnPeriodicity)
        End Get
    End Property

    Public ReadOnly Property Calculated() As Boolean Implements IPeriod.Calculated
        Get
            Return IsCalculatedPeriodicity(mnPeriodicity)
        End Get
    End Property

    Public ReadOnly Property Parameters() As String Implements IPeriod.Parameters
        Get
            Return msParameters
        End Get
    End Property

    ''' <summary>
    ''' A value set here replaces the computed text until Initialize runs again.
    ''' </summary>
    Public Property Description() As String Implements IPeriod.Description
        Get
            Return msDescription
        End Get
        Set(ByVal value As String)
            msDescription = value
        End Set
    End Property

    Public Property DescriptionTL() As String Implements IPeriod.DescriptionTL
        Get
            ' While no translated text is set, TL is applied to the current description on each
            ' read.
            Return If(msDescriptionTL, TL(msDescription))
        End Get
        Set(ByVal value As String)
            msDescriptionTL = value
        End Set
    End Property

    Public Property ShortDescription() As String Implements IPeriod.ShortDescription
        Get
            Return msShort
        End Get
        Set(ByVal value As String)
            msShort = value
        End Set
    End Property

    Public Property ShortDescriptionTL() As String Implements IPeriod.ShortDescriptionTL
        Get
            Return If(msShortTL, TL(msShort))
        End Get
        Set(ByVal value As String)
            msShortTL = value
        End Set
    End Property

    Public Property XShortDescription() As String Implements IPeriod.XShortDescription
        Get
            Return msXShort
        End Get
        Set(ByVal value As String)
            msXShort = value
        End Set
    End Property

    Public Property XShortDescriptionTL() As String Implements IPeriod.XShortDescriptionTL
        Get
            Return If(msXShortTL, TL(msXShort))
        End Get
        Set(ByVal value As String)
            msXShortTL = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; the copy constructor and Clone carry it over.
    ''' </summary>
    Public Property NumBarsToLoad() As Integer Implements IPeriod.NumBarsToLoad
        Get
            Return mnNumBarsToLoad
        End Get
        Set(ByVal value As Integer)
            mnNumBarsToLoad = value
        End Set
    End Property

    ' The number of bars the period is analysed over (a profile's period settings; Analyze above says whether).
    Public Property MinRecs As Integer
    ' Shorter periods first (015 CDSSManager keeps the profile's periods sorted to step from one to the next).
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' obj must be a CPeriod, or the cast throws.
        Dim oOther As CPeriod = CType(obj, CPeriod)
        ' Orders by periodicity value, then compression. Base and parameters are not compared, so
        ' Renko 5 and Renko 10 on the same Daily 1 base compare equal.
        If Periodicity <> oOther.Periodicity Then Return Periodicity.CompareTo(oOther.Periodicity)
        Return Compression.CompareTo(oOther.Compression)
    End Function

    ' Whether the period's strategies and patterns are analysed (the strategy finder analyses one period's strategies alone).
    Public Property AnalyzeStrategies As Boolean = True
    Public Property AnalyzePatterns As Boolean = True

    ' A copy of the period with its analysis settings.
    Public Function Clone() As CPeriod
        ' New(Me) copies the period and NumBarsToLoad; the With block adds the analysis flags and
        ' MinRecs, which the copy constructor leaves at their defaults.
        Return New CPeriod(Me) With {.Analyze = Analyze, .AnalyzeStrategies = AnalyzeStrategies, .AnalyzePatterns = AnalyzePatterns, .MinRecs = MinRecs}
    End Function

End Class
