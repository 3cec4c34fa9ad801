Option Explicit On

Imports DrasaDex

' Option symbology and expiry dates as the option-data loader (CTempLoadOpraOptionData) and its dialog
' (frmTempOptionValidation) read and build them: OSI symbols (root padded to 6, yymmdd, C/P, strike x 1000 in
' 8 digits, e.g. "IBM   240216C00180000"), the month letter codes of the older quote lines (A-L calls and
' M-X puts for January to December) and the monthly expiry (the month's third Saturday).
Public Module modOptionsUtils

    Public Function BuildOptionSymbolOSI(ByVal bCall As Boolean, ByVal sUnderlying As String, ByVal dExpiration As Date, ByVal fStrike As Single) As String
        Return sUnderlying.PadRight(6) & dExpiration.ToString("yyMMdd") & If(bCall, "C", "P") & CLng(Math.Round(fStrike * 1000.0)).ToString("00000000")
    End Function

    Public Sub ParseOptionSymbol(ByVal sSymbol As String, ByRef bCall As Boolean, ByRef sUnderlying As String, ByRef dExpiration As Date, ByRef fStrike As Single)
        Dim nSide As Integer = sSymbol.Length - 9
        sUnderlying = sSymbol.Substring(0, nSide - 6).Trim
        dExpiration = Date.ParseExact(sSymbol.Substring(nSide - 6, 6), "yyMMdd", Globalization.CultureInfo.InvariantCulture)
        bCall = (Char.ToUpper(sSymbol(nSide)) = "C"c)
        fStrike = CSng(Long.Parse(sSymbol.Substring(nSide + 1)) / 1000.0)
    End Sub

    Public Function IsCallLetterCode(ByVal cCode As Char) As Boolean
        Return Char.ToUpper(cCode) >= "A"c AndAlso Char.ToUpper(cCode) <= "L"c
    End Function

    ' The monthly expiry of the letter's month in the year nYear (two digits taken as 20yy).
    Public Function ExpirationDate(ByVal bCall As Boolean, ByVal cCode As Char, ByVal nYear As Integer) As Date
        Dim nMonth As Integer = AscW(Char.ToUpper(cCode)) - AscW(If(bCall, "A"c, "M"c)) + 1
        Return MakeMonthThirdSaturday(New Date(If(nYear < 100, 2000 + nYear, nYear), nMonth, 1))
    End Function

    Public Function MakeMonthThirdSaturday(ByVal dDate As Date) As Date
        Dim dFirst As New Date(dDate.Year, dDate.Month, 1)
        Return dFirst.AddDays((DayOfWeek.Saturday - dFirst.DayOfWeek + 7) Mod 7 + 14)
    End Function

End Module
