''' <summary>
''' Compares Single and Double values within a tolerance, returning -1, 0 or 1. It also offers small
''' numeric helpers: a price-precision estimate for one record of a data series, percent conversion,
''' clamping, factorial, a boolean-text test and decimal-place counting. The price and mixed-type
''' comparisons funnel into CompareSingles or CompareDoubles, and GetDPPricePrecission relies on
''' NumDecimals. Every routine wraps its body in the same Try block, whose Catch filter calls
''' FilterNativeException with the current exception pointers and a stack string. When the filter
''' accepts, LogError records the exception and the routine returns its type's default (0 or False);
''' a rejected exception propagates to the caller.
''' </summary>
Public Module modMathUtils

    ''' <summary>
    ''' Fixed tolerance used by ComparePrices and CompareSinglesPct. Values whose difference is
    ''' strictly under 0.01 count as equal, so 10.00 vs 10.005 gives 0 but 10.00 vs 10.02 gives -1.
    ''' </summary>
    Public Const PRICE_EPSILON As Single = 0.01
    ''' <summary>
    ''' Substituted by CompareDoubles when the caller passes a precision of zero or less;
    ''' CompareSingles has no such fallback.
    ''' </summary>
    Public Const DEFAULT_DOUBLE_PRECISION As Double = 0.00001

    Function ComparePrices(fPrice1 As Single, fPrice2 As Single) As Integer
        Const PROCEDURE_NAME As String = "ComparePrices"

        Dim sNativeStack As String = String.Empty

        Try

            ' Uses the fixed 0.01 tolerance, so sub-cent differences are ignored whatever the
            ' price scale.
            ComparePrices = CompareSingles(fPrice1, fPrice2, PRICE_EPSILON)

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            ' Reached only when the filter returns True. The function result was never assigned,
            ' so it stays 0, which callers read as equal.
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Function CompareDoubleToSingle(dDouble As Double, fSingle As Single, dPrecision As Double) As Integer
        Const PROCEDURE_NAME As String = "CompareDoubleToSingle"

        Dim sNativeStack As String = String.Empty

        Try

            ' The Single is widened to Double and keeps its rounding: 0.1F becomes about
            ' 0.1000000015. With a precision of 1E-10, a Double 0.1 therefore compares as -1.
            CompareDoubleToSingle = CompareDoubles(dDouble, fSingle, dPrecision)

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Function CompareSingleToDouble(fSingle As Single, dDouble As Double, dPrecision As Double) As Integer
        Const PROCEDURE_NAME As String = "CompareSingleToDouble"

        Dim sNativeStack As String = String.Empty

        Try

            ' Same widening as CompareDoubleToSingle, with the argument order kept so the sign is
            ' read from the Single's side.
            CompareSingleToDouble = CompareDoubles(fSingle, dDouble, dPrecision)

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Public Function CompareSingles(fValue1 As Single, fValue2 As Single, fPrecission As Single) As Integer
        Const PROCEDURE_NAME As String = "CompareSingles"

        Dim sNativeStack As String = String.Empty

        Try

            Dim fCompare As Single = fValue1 - fValue2
            ' The test is strictly less-than, so a difference exactly equal to the precision is
            ' not equal. With a precision of 0 or less this test never passes, and identical
            ' values fall to the last branch and return 1. A NaN difference also returns 1,
            ' because both comparisons are false.
            If Math.Abs(fCompare) < fPrecission Then
                CompareSingles = 0
                Exit Function
            ElseIf fCompare < 0.0 Then
                CompareSingles = -1
                Exit Function
            Else
                CompareSingles = 1
                Exit Function
            End If

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Public Function CompareDoubles(dValue1 As Double, dValue2 As Double, dPrecision As Double) As Integer
        Const PROCEDURE_NAME As String = "CompareDoubles"

        Dim sNativeStack As String = String.Empty

        Try

            ' Replacing a non-positive precision keeps identical inputs returning 0. The parameter
            ' is ByVal, so the caller's value is untouched.
            If dPrecision <= 0.0 Then dPrecision = DEFAULT_DOUBLE_PRECISION

            Dim dCompare As Double = dValue1 - dValue2
            ' With the default precision, 1.000001 vs 1.0 differs by 1E-6, which is under 1E-5,
            ' giving 0.
            If Math.Abs(dCompare) < dPrecision Then
                CompareDoubles = 0
                Exit Function
            ElseIf dCompare < 0.0 Then
                CompareDoubles = -1
                Exit Function
            Else
                CompareDoubles = 1
                Exit Function
            End If

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Function GetDPPricePrecission(oDP As DrasaDex.CNSDPBase, nRec As Integer) As Integer
        Const PROCEDURE_NAME As String = "GetDPPricePrecission"

        Dim sNativeStack As String = String.Empty

        Try

            ' An out-of-range index returns 2 without reading the series. When NumRec is 0 every
            ' index is out of range, which also keeps the NumRec - 1 read below from running on an
            ' empty series.
            If nRec < 0 Or nRec >= oDP.NumRec Then
                GetDPPricePrecission = 2
                Exit Function
            End If

            ' Takes the largest decimal count, as reported by NumDecimals, among the record's
            ' open, high, low and close.
            Dim nCurrPrecission As Integer = _
                Math.Max(
                NumDecimals(oDP.Open(nRec)), Math.Max(NumDecimals(oDP.High(nRec)),
                Math.Max(NumDecimals(oDP.Low(nRec)), NumDecimals(oDP.Close(nRec)))))
            ' The floor is chosen from the last record's close, not from record nRec's close, so
            ' every record of a series gets the same minimum.
            Dim fClose = oDP.Close(oDP.NumRec - 1)
            ' Select Case True takes the first case that is True, so the order from the smallest
            ' bound up matters. A last close of 5 fails the first test and gets a floor of 3: a
            ' record whose prices count 2 decimals yields 3, while one with 5 decimals yields 5.
            Select Case True
                Case fClose < 2
                    GetDPPricePrecission = Math.Max(4, nCurrPrecission)
                Case fClose < 10
                    GetDPPricePrecission = Math.Max(3, nCurrPrecission)
                Case Else
                    GetDPPricePrecission = Math.Max(2, nCurrPrecission)
            End Select

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Function MakePercent(fValue As Single) As Single
        Const PROCEDURE_NAME As String = "MakePercent"

        Dim sNativeStack As String = String.Empty

        Try

            ' Turns a ratio into a percent change. For example, 1.25 gives 25 and 0.9 gives about
            ' -10, since Single arithmetic is approximate.
            MakePercent = (fValue - 1) * 100

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Function CompareSinglesPct(fValue1 As Single, fValue2 As Single, fMaxPct As Single) As Integer
        Const PROCEDURE_NAME As String = "CompareSinglesPct"

        Dim sNativeStack As String = String.Empty

        Try

            ' Relative change from fValue1 to fValue2 as a fraction, so fMaxPct is a fraction too
            ' (0.05 for five percent). Single division does not throw when fValue1 is 0: it yields
            ' an infinity whose sign decides the result, or NaN when both values are 0, which ends
            ' in 1.
            Dim fChange As Single = (fValue2 - fValue1) / fValue1
            ' The 0.01 tolerance widens the band. For 100 to 103 with fMaxPct 0.05, 0.03 is
            ' compared with 0.05; the gap of 0.02 gives -1, so the result is 0. For 100 to 110,
            ' 0.1 against 0.05 gives 1, so the sign of the change decides and the result is 1.
            If CompareSingles(Math.Abs(fChange), fMaxPct, PRICE_EPSILON) <= 0 Then
                CompareSinglesPct = 0
                Exit Function
            ElseIf fChange < 0.0 Then
                CompareSinglesPct = -1
                Exit Function
            Else
                CompareSinglesPct = 1
                Exit Function
            End If

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Public Sub IntRangeCheck(ByRef val As Integer, min As Integer, max As Integer)
        Const PROCEDURE_NAME As String = "IntRangeCheck"

        Dim sNativeStack As String = String.Empty

        Try

            ' Max is applied before min, so when min exceeds max the value ends at min. For
            ' example, val 5 with min 10 and max 3 becomes 3, then 10.
            If val > max Then val = max
            If val < min Then val = min

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Sub

    Function Factorial(nBase As Integer) As Double
        Const PROCEDURE_NAME As String = "Factorial"

        Dim sNativeStack As String = String.Empty

        Try

            Dim i As Integer
            ' A Double result avoids Integer overflow. Inputs of 0, 1 or below skip the loop and
            ' return 1. From 171 upward the product exceeds Double range and becomes positive
            ' infinity without an exception.
            Dim dFact As Double = 1.0
            For i = nBase To 2 Step -1
                dFact *= i
            Next
            Factorial = dFact

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Function IsBool(ByVal sData As String) As Boolean
        Const PROCEDURE_NAME As String = "IsBool"

        Dim sNativeStack As String = String.Empty

        ' Accepts only the words True and False in any letter case, as given by Boolean.TrueString
        ' and FalseString; text such as 1, yes, or a word with surrounding spaces returns False.
        ' Or evaluates both comparisons.
        Try

            ' StrComp CompareMethod.Text kullanmak yeterli
            IsBool = StrComp(Boolean.FalseString, sData, CompareMethod.Text) = 0 Or StrComp(Boolean.TrueString, sData, CompareMethod.Text) = 0

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

    Function NumDecimals(ByVal fNumber As Double) As Integer
        Const PROCEDURE_NAME As String = "NumDecimals"

        Dim sNativeStack As String = String.Empty

        Try

            Dim nDecimals As Integer
            ' Each pass shifts one decimal digit left until the fractional part is under 1E-8,
            ' capped at 8 passes; nDecimals starts at 0, so whole numbers return 0. For example,
            ' 1.25 becomes 12.5 and then 125, giving 2. Values with no exact binary form can keep
            ' a tiny fraction and run to the cap. Floor also handles negatives: -2.5 leaves 0.5 on
            ' the first pass.
            Do While nDecimals < 8 And Math.Abs(fNumber - Math.Floor(fNumber)) > 0.00000001
                fNumber *= 10
                nDecimals += 1
            Loop
            NumDecimals = nDecimals

        Catch e As System.Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            Call DrasaDex.modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeStack, False)

        End Try

    End Function

End Module
