' Holds one record of eight Single values and moves it to and from a binary stream. Six values are
' always present, and the last two are stored only when the price type is enuOptionableStatsV2.
' FromBinary, ToBinary and Size all branch on that same price type, so a record must be read with
' the price type it was written with, or every later read on the stream is off by 8 bytes. IsEmpty
' and the rounding CompareTo also look at the extra pair only for that type, while the IComparable
' CompareTo and ToString always use all eight. Each method logs any exception its filter accepts
' and then returns the default value.
Imports System.IO
Imports System.Runtime.InteropServices
Imports DrasaDex

''' <summary>
''' Structure TypeIVParams
''' </summary>
''' <remarks></remarks>
Public Structure TypeIVParams
    Implements IComparable

#Region " Variable Declarations "

    ''' <summary>
    ''' fIVA through fIVAvg form the six-field layout shared by every price type, in the order they
    ''' are serialized.
    ''' </summary>
    Public fIVA As Single
    Public fIVB As Single
    Public fIVC As Single
    Public fIVD As Single
    Public fIVE As Single
    Public fIVAvg As Single
    ''' <summary>
    ''' This field and fOISum are read and written only for enuOptionableStatsV2. For other price
    ''' types FromBinary leaves them at whatever they held before.
    ''' </summary>
    Public fVolSum As Single
    Public fOISum As Single

#End Region

#Region " Functions "

    ''' <summary>
    ''' True when every field that the given price type stores is zero. Because these are Single
    ''' comparisons, negative zero counts as zero and NaN never does.
    ''' </summary>
    Public Function IsEmpty(ByVal nPriceType As modNSDataStorage.enuPriceType) As Boolean
        Dim sProcName As String = String.Empty
        Try
            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                Return (Me.fIVA = 0) AndAlso (Me.fIVB = 0) AndAlso (Me.fIVC = 0) AndAlso (Me.fIVD = 0) AndAlso (Me.fIVE = 0) AndAlso (Me.fIVAvg = 0) AndAlso (Me.fVolSum = 0) AndAlso (Me.fOISum = 0)
            End If
            ' For other price types fVolSum and fOISum are ignored, so a record with leftover
            ' values there still reports empty.
            Return (Me.fIVA = 0) AndAlso (Me.fIVB = 0) AndAlso (Me.fIVC = 0) AndAlso (Me.fIVD = 0) AndAlso (Me.fIVE = 0) AndAlso (Me.fIVAvg = 0)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            ' Log the CLR error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Function

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Deserializes data from the Binary reader and sets current object with the resulting values.
    ''' </summary>
    ''' <param name="oBin"></param>
    ''' <remarks></remarks>
    Public Sub FromBinary(ByVal oBin As BinaryReader, ByVal nPriceType As modNSDataStorage.enuPriceType)
        Dim sProcName As String = String.Empty
        Try
            ' Reads follow exactly the order ToBinary writes, 4 bytes per Single. If the stream
            ' ends part way, the fields already read keep their new values and the rest keep their
            ' old ones.
            fIVA = oBin.ReadSingle
            fIVB = oBin.ReadSingle
            fIVC = oBin.ReadSingle
            fIVD = oBin.ReadSingle
            fIVE = oBin.ReadSingle
            fIVAvg = oBin.ReadSingle
            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                fVolSum = oBin.ReadSingle
                fOISum = oBin.ReadSingle
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            ' Log the CLR error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Produces serialized binary value(s) from the cureent object.
    ''' </summary>
    ''' <param name="oBin"></param>
    ''' <remarks></remarks>
    Public Sub ToBinary(ByVal oBin As BinaryWriter, ByVal nPriceType As modNSDataStorage.enuPriceType)
        Dim sProcName As String = String.Empty
        Try
            ' BinaryWriter stores each Single as 4 little-endian bytes, so this writes 24 bytes,
            ' or 32 for enuOptionableStatsV2, matching Size.
            oBin.Write(fIVA)
            oBin.Write(fIVB)
            oBin.Write(fIVC)
            oBin.Write(fIVD)
            oBin.Write(fIVE)
            oBin.Write(fIVAvg)
            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                oBin.Write(fVolSum)
                oBin.Write(fOISum)
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            ' Log the CLR error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns size of the type's data fields.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Size(ByVal nPriceType As modNSDataStorage.enuPriceType) As Integer
        Dim sProcName As String = String.Empty
        Try
            ' Use any internal single field to calc the size.
            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                ' Len of a Single is 4, which gives 32 bytes here and 24 below. The method is
                ' Shared, so a record length can be computed without an instance.
                Return 8 * Len(CType(0, Single))
            End If
            Return 6 * Len(CType(0, Single))
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            ' Log the CLR error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Function

    ''' <summary>
    ''' Compares field by field after rounding both sides to nDecimals places and returns the first
    ''' nonzero result. For example, with nDecimals 3, fIVA values of 0.1234 and 0.1236 round to
    ''' 0.123 and 0.124 and give -1. With nDecimals 2 both round to 0.12, so the comparison moves on
    ''' to fIVB.
    ''' </summary>
    Public Function CompareTo(ByVal tParams As TypeIVParams, ByVal nPriceType As modNSDataStorage.enuPriceType,
                              ByVal nDecimals As Integer) As Integer
        Dim sProcName As String = String.Empty
        Try
            Dim nRes As Integer
            ' The values are widened to Double and rounded with midpoints going to the even digit.
            ' An nDecimals outside 0 to 15 makes Math.Round throw.
            nRes = Math.Round(fIVA, nDecimals).CompareTo(Math.Round(tParams.fIVA, nDecimals))
            ' A nonzero Integer converts to True, so this returns at the first field that differs.
            If nRes Then Return nRes
            nRes = Math.Round(fIVB, nDecimals).CompareTo(Math.Round(tParams.fIVB, nDecimals))
            If nRes Then Return nRes
            nRes = Math.Round(fIVC, nDecimals).CompareTo(Math.Round(tParams.fIVC, nDecimals))
            If nRes Then Return nRes
            nRes = Math.Round(fIVD, nDecimals).CompareTo(Math.Round(tParams.fIVD, nDecimals))
            If nRes Then Return nRes
            nRes = Math.Round(fIVE, nDecimals).CompareTo(Math.Round(tParams.fIVE, nDecimals))
            If nRes Then Return nRes
            nRes = Math.Round(fIVAvg, nDecimals).CompareTo(Math.Round(tParams.fIVAvg, nDecimals))
            If nRes Then Return nRes
            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                nRes = Math.Round(fVolSum, nDecimals).CompareTo(Math.Round(tParams.fVolSum, nDecimals))
                If nRes Then Return nRes
                nRes = Math.Round(fOISum, nDecimals).CompareTo(Math.Round(tParams.fOISum, nDecimals))
                If nRes Then Return nRes
            End If
            Return 0
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            ' Log the CLR error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the overload above, this compares unrounded values and always includes fVolSum and
    ''' fOISum. Single.CompareTo places NaN before every number.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim sProcName As String = String.Empty
        Try
            Dim nRes As Integer
            ' An argument that is not a TypeIVParams fails this conversion and goes to the
            ' exception handler.
            Dim tParams As TypeIVParams = CType(obj, TypeIVParams)
            nRes = Me.fIVA.CompareTo(tParams.fIVA)
            If nRes Then Return nRes
            nRes = Me.fIVB.CompareTo(tParams.fIVB)
            If nRes Then Return nRes
            nRes = Me.fIVC.CompareTo(tParams.fIVC)
            If nRes Then Return nRes
            nRes = Me.fIVD.CompareTo(tParams.fIVD)
            If nRes Then Return nRes
            nRes = Me.fIVE.CompareTo(tParams.fIVE)
            If nRes Then Return nRes
            nRes = Me.fIVAvg.CompareTo(tParams.fIVAvg)
            If nRes Then Return nRes
            nRes = Me.fVolSum.CompareTo(tParams.fVolSum)
            If nRes Then Return nRes
            nRes = Me.fOISum.CompareTo(tParams.fOISum)
            If nRes Then Return nRes
            Return 0
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            ' Log the CLR error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Function

    Overrides Function ToString() As String
        Dim sProcName As String = String.Empty
        Dim sTemp As String
        Try
            ' fVolSum and fOISum are printed under the labels VolAvg and OIAvg, and all eight
            ' fields appear whatever the price type.
            sTemp = String.Format("IVA={0},IVB={1},IVC={2},IVD={3},IVE={4},IVAvg={5},VolAvg={6},OIAvg={7}",
                Format(fIVA, "G"), Format(fIVB, "G"), Format(fIVC, "G"), Format(fIVD, "G"), Format(fIVE, "G"),
                Format(fIVAvg, "G"), Format(fVolSum, "G"), Format(fOISum, "G"))
            Return sTemp
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sProcName)
            ' Log the CLR error.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, False)
        End Try
    End Function

#End Region

End Structure
