' Holds rectangle settings and stores them in a binary stream after the base class's part. One
' flag, set through InRange, turns the same object into an inside-range drawing. Setting it
' changes the graph type, and CheckGraphType then accepts the inside-range type instead of the
' rectangle type. The flag is not part of the stream, so it lasts only as long as the object.
Imports System.IO
Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CDrawSettingsRectangle
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Int16 = 1
    Private Const CURRENT_VERSION As Int16 = VERSION_1

    Friend nPeriod As enuPeriodicity
    Friend nRealLine As Byte
    Friend lTag As Int32
    Friend nChartZone As enuPCDChartZone
    Friend nCompression As Int16
    Friend sTPExchange As String
    ''' <summary>
    ''' Held only in memory, since neither ToBinary nor FromBinary touches it.
    ''' </summary>
    Private mbInRange As Boolean
    Friend bShowAcrossTimeframes As Boolean

    Property InRange() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' The catch runs only when FilterNativeException returns True. It then logs the
                ' error with the native details, and the property returns False because nothing
                ' was assigned.
                InRange = mbInRange
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bSetInRange As Boolean)
            ' Setting True switches the graph type to inside-range, while setting False leaves the
            ' graph type as it was.
            mbInRange = bSetInRange
            If mbInRange = True Then
                mnGraphType = enuGraphType.enuGraphTypeInsideRange
            End If
        End Set
    End Property

    Protected Overrides Sub FromBinary(ByVal oReader As BinaryReader)
        MyBase.FromBinary(oReader)

        nPeriod = ByteToPeriodicity(oReader.ReadByte)
        nRealLine = oReader.ReadByte
        lTag = oReader.ReadInt32
        nChartZone = oReader.ReadInt32
        nCompression = oReader.ReadInt16
        sTPExchange = oReader.ReadString
        bShowAcrossTimeframes = (oReader.ReadInt16 <> 0)
    End Sub
    Protected Overrides Sub ToBinary(ByVal oWriter As BinaryWriter)
        MyBase.ToBinary(oWriter)
        oWriter.Write(PeriodicityToByte(nPeriod))
        oWriter.Write(nRealLine)
        oWriter.Write(lTag)
        oWriter.Write(nChartZone)
        oWriter.Write(nCompression)
        oWriter.Write(sTPExchange)
        oWriter.Write(CType(bShowAcrossTimeframes, Int16))
    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        ' The flag selects which single graph type is accepted as valid.
        If mbInRange = True Then
            Return (mnGraphType = enuGraphType.enuGraphTypeInsideRange)
        Else
            Return (mnGraphType = enuGraphType.enuGraphTypeRectangle)
        End If
    End Function
End Class
