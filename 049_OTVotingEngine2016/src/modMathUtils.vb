Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Runtime.InteropServices
Imports DrasaDex

Public Module modMathUtils


    ''' <summary>
    ''' Two prices count as equal when they differ by strictly less than this, so 10.00 and 10.005
    ''' are equal but 10.00 and 10.02 are not. It is also the slack on ratios in CompareSinglesPct.
    ''' </summary>
    Public Const PRICE_EPSILON As Single = 0.01
    Public Const DEFAULT_DOUBLE_PRECISION As Double = 0.00001
        
    ''' <summary>
    ''' Compares two prices.
    ''' </summary>
    ''' <returns>Negative 1 if fPrice1 less than fPrice2, 0 if fPrice1 = fPrice2, +1 if fPrice1 greater than fPrice2. 
    ''' Equality is based on PRICE_EPSILON.</returns>
    ''' <remarks></remarks>
    Public Function ComparePrices(ByVal fPrice1 As Single, ByVal fPrice2 As Single) As Integer
        Dim sProcName As String = "ComparePrices"
        Dim sNativeStackInfo As String = String.Empty

        Try
            ' If an error is logged instead, the result stays at its default 0, which reads as
            ' equal.
            ComparePrices = CompareSingles(fPrice1, fPrice2, PRICE_EPSILON)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try

    End Function


    ''' <summary>
    ''' Compares a double to a single and returns Negative 1 if dDouble less than fSingle, 0 if dDouble= fSingle, +1 if dDouble > fSingle.
    ''' </summary>
    ''' <returns>Negative 1 if dDouble less than fSingle, 0 if dDouble= fSingle, +1 if dDouble > fSingle.</returns>
    ''' <remarks></remarks>
    Public Function CompareDoubleToSingle(ByVal dDouble As Double, _
                                            ByVal fSingle As Single, _
                                            ByVal dPrecision As Double) As Integer
        Dim sProcName As String = "CompareDoubleToSingle"
        Dim sNativeStackInfo As String = String.Empty

        Try
            ' fSingle widens to Double with its binary rounding intact. For example, 0.1 as Single
            ' becomes about 0.10000000149, so a precision finer than that error makes it differ
            ' from the Double 0.1.
            CompareDoubleToSingle = CompareDoubles(dDouble, _
                                                    fSingle, _
                                                    dPrecision)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Compares a single to a double and returns Negative 1 if fSingle less than dDouble, 0 if fSingle= dDouble, +1 if fSingle > dDouble.
    ''' </summary>
    ''' <returns>Negative 1 if fSingle less than dDouble, 0 if fSingle= dDouble, +1 if fSingle > dDouble.</returns>
    ''' <remarks></remarks>
    Public Function CompareSingleToDouble(ByVal fSingle As Single, _
                                            ByVal dDouble As Double, _
                                            ByVal dPrecision As Double) As Integer
        Dim sProcName As String = "CompareSingleToDouble"
        Dim sNativeStackInfo As String = String.Empty

        Try
            ' This is the same widening as CompareDoubleToSingle with the operands swapped, so the
            ' sign follows fSingle.
            CompareSingleToDouble = CompareDoubles(fSingle, _
                                                    dDouble, _
                                                    dPrecision)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Compares two singles and returns Negative 1 if fValue1 - fValue2 less than 0, 0 if fValue1 - fvalue2 = 0, +1 if fValue1-fValue2 greater than 0.
    ''' </summary>
    Public Function CompareSingles(ByVal fValue1 As Single, _
                                        ByVal fValue2 As Single, _
                                        ByVal fPrecission As Single) As Integer
        Dim sProcName As String = "CompareSingles"
        Dim sNativeStackInfo As String = String.Empty
        Dim fDiff As Single

        Try
            fDiff = fValue1 - fValue2

            ' The comparison is strict: a difference exactly equal to the precision is not equal.
            ' Unlike CompareDoubles, a precision of zero or less is used as given, not replaced by
            ' a default.
            If System.Math.Abs(fDiff) < fPrecission Then
                CompareSingles = 0
            ElseIf fDiff < 0 Then
                CompareSingles = -1
            Else
                CompareSingles = 1
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Compares two doubles and returns Negative 1 if dValue1 - dValue2 less than 0, 0 if dValue1 - dvalue2 = 0, +1 if dValue1-dValue2 greater than 0.
    ''' </summary>
    Public Function CompareDoubles(ByVal dValue1 As Double, _
                                        ByVal dValue2 As Double, _
                                        ByVal dPrecision As Double) As Integer
        Dim sProcName As String = "CompareDoubles"
        Dim sNativeStackInfo As String = String.Empty
        Dim dDiff As Double

        Try
            ' dPrecision is ByVal, so this replacement never reaches the caller.
            If dPrecision <= (0) Then dPrecision = DEFAULT_DOUBLE_PRECISION

            dDiff = dValue1 - dValue2

            If System.Math.Abs(dDiff) < dPrecision Then
                CompareDoubles = 0
            ElseIf dDiff < 0 Then
                CompareDoubles = -1
            Else
                CompareDoubles = 1
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' GetDPPricePrecission determines the number of digits to express the price.
    ''' </summary>
    ''' <returns>number of decimals up to 8 or a Factor of 10 such that fPrice/Factor >= 1</returns>
    Public Function GetDPPricePrecission(ByVal oDP As CNSDPBase, _
                                        ByVal nRec As Integer) As Integer

        Const PROC_NAME As String = "GetDPPricePrecission"
        Dim sNativeStackInfo As String = String.Empty

        Try
            ' An out-of-range record, including any record when NumRec is 0, gives 2. A valid nRec
            ' implies NumRec is at least 1, which keeps the NumRec - 1 read below in range.
            If nRec < (0) Or nRec >= oDP.NumRec Then
                GetDPPricePrecission = 2
            Else
                Dim nDecimals As Integer
                Dim fMaxPrice As Single

                ' These are the decimals present in the requested bar's four prices.
                nDecimals = Math.Max(NumDecimals(oDP.Open(nRec)), _
                                      Math.Max(NumDecimals(oDP.High(nRec)), _
                                                Math.Max(NumDecimals(oDP.Low(nRec)), _
                                                          NumDecimals(oDP.Close(nRec)))))

                ' Magnitude comes from the last record's close, not from bar nRec. Example: last
                ' close 1.35 with bar decimals 2 gives 4, last close 5 with bar decimals 5 gives
                ' 5, and last close 150 with bar decimals 2 gives 2. Outside the error path the
                ' result lies from 2 to 8.
                fMaxPrice = oDP.Close(oDP.NumRec - 1)
                Select Case True

                    Case fMaxPrice < 2
                        GetDPPricePrecission = Math.Max(4, nDecimals)
                    Case fMaxPrice < 10
                        GetDPPricePrecission = Math.Max(3, nDecimals)
                    Case Else
                        GetDPPricePrecission = Math.Max(2, nDecimals)
                End Select
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)

            Call LogError( _
                        ex, _
                        Err.Number, _
                        Err.Description, _
                        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, _
                        False)
        End Try
    End Function

    ''' <summary>
    ''' MakePercent takes the 1 + a percent change as a multiple
    ''' and returns the percent gain/loss.
    ''' </summary>
    Public Function MakePercent(ByVal fValue As Single) As Single

        Const PROC_NAME As String = "MakePercent"
        Dim sNativeStackInfo As String = String.Empty

        Try
            ' Example: 1.05 gives 5, 0.90 gives about -10 after Single rounding, and 1 gives 0.
            MakePercent = (fValue - 1) * 100

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)

            Call LogError( _
                            ex, _
                            Err.Number, _
                            Err.Description, _
                            ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, _
                            False)
        End Try
    End Function

    ''' <summary>
    ''' CompareSinglesPct checks whether 2 single values lie within fMaxPct of
    ''' each other. Returns -1, 0, +1 if less than, within percent,
    ''' greater than.
    ''' </summary>
    ''' <returns>Negative 1 if (fValue2 - fValue1) / fValue1 is below -fMaxPct; 0 if it lies within fMaxPct; + 1 if it is above fMaxPct. </returns>
    ''' <param name="fValue1">Value to compare.</param>
    ''' <param name="fValue2">Value to compare.</param>
    ''' <param name="fMaxPct">Precission given as a percent, i.e. a value of 0.20 means 20%. </param>
    Public Function CompareSinglesPct(ByVal fValue1 As Single, _
                                        ByVal fValue2 As Single, _
                                        ByVal fMaxPct As Single) As Integer

        Dim sProcName As String = "CompareSinglesPct"
        Dim sNativeStackInfo As String = String.Empty
        Dim fDiff As Single

        Try
            ' The change is relative to fValue1. If fValue1 is 0 the Single division does not
            ' throw. It yields infinity, giving +1 or -1 by the sign of fValue2, or NaN when both
            ' are 0, which returns +1.
            fDiff = (fValue2 - fValue1) / fValue1
            ' PRICE_EPSILON widens fMaxPct by about one percentage point. With fMaxPct 0.20,
            ' values 100 and 120.5 give 0.205 and return 0, while 100 and 122 give 0.22 and return
            ' +1. Ratios below fMaxPct also return 0.
            If CompareSingles(Abs(fDiff), fMaxPct, PRICE_EPSILON) <= 0 Then
                CompareSinglesPct = 0
            ElseIf fDiff < 0 Then
                CompareSinglesPct = -1
            Else
                CompareSinglesPct = 1
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' IntRangeCheck checks that val in Range max to min, if not sets val equal m or max.
    ''' </summary>
    Public Sub IntRangeCheck(ByRef val As Integer, _
                                ByVal min As Integer, _
                                ByVal max As Integer)

        Const PROC_NAME As String = "IntRangeCheck"

        Dim sNativeStackInfo As String = String.Empty

        Try
            ' max is applied before min, so when min exceeds max the result is min.
            If val > max Then
                val = max
            End If
            If val < min Then
                val = min
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)

            Call LogError( _
                            ex, _
                            Err.Number, _
                            Err.Description, _
                            ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, _
                            False)
        End Try
    End Sub


    ''' <summary>
    ''' Factorial calculates n!
    ''' </summary>
    Public Function Factorial(ByVal nBase As Integer) As Double

        Const PROC_NAME As String = "Factorial"
        Dim sNativeStackInfo As String = String.Empty
        Dim n As Integer
        Dim dMult As Double

        Try
            dMult = 1
            ' The loop is skipped for nBase of 1 or less, so 0, 1 and negative inputs give 1. From
            ' 171 up the Double overflows to positive infinity without an exception.
            For n = nBase To 2 Step -1
                dMult = dMult * n
            Next

            Factorial = dMult
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)

            Call LogError( _
                            ex, _
                            Err.Number, _
                            Err.Description, _
                            ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, _
                            False)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for the text of Boolean.TrueString or Boolean.FalseString in any letter
    ''' case. Surrounding spaces, digits such as 1 or 0, and Yes or No are rejected.
    ''' </summary>
    Public Function IsBool(ByVal sData As String) As Boolean

        Const PROC_NAME As String = "IsBool"
        Dim sNativeStackInfo As String = String.Empty

        Try

            IsBool = (StrComp(Boolean.FalseString, sData, CompareMethod.Text) = 0) Or _
                        (StrComp(Boolean.TrueString, sData, CompareMethod.Text) = 0)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)

            Call LogError( _
                            ex, _
                            Err.Number, _
                            Err.Description, _
                            ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, _
                            False)
        End Try

    End Function


    ''' <summary>
    ''' Counts the digits after the decimal point by scaling by 10 until the fraction falls below
    ''' 1e-8, stopping at 8. Example: 1.25 becomes 12.5 then 125, giving 2, and a whole number gives
    ''' 0. Abs keeps negative inputs working the same way.
    ''' </summary>
    Public Function NumDecimals(ByVal fNumber As Double) As Integer

        Const PROC_NAME As String = "NumDecimals"
        Dim sNativeStackInfo As String = String.Empty
        Dim n As Integer

        Try

            Do While n < 8 And Abs(fNumber - Math.Floor(fNumber)) > 0.00000001
                fNumber = fNumber * 10.0#
                n = n + 1
            Loop
            NumDecimals = n
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStackInfo)

            Call LogError( _
                            ex, _
                            Err.Number, _
                            Err.Description, _
                            ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, _
                            False)
        End Try

    End Function


End Module
