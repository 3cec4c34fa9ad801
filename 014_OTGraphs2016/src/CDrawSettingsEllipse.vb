' Holds the settings of an ellipse drawing that can also act as an arc, and streams its placement
' fields to and from a binary stream after the base class's data. The Arc property ties the arc
' flag to the graph type. CheckGraphType reads that flag to decide which graph type is valid. The
' arc flag lives only in memory, since neither stream method here writes or reads it.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

Public Class CDrawSettingsEllipse
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1

    Private Const CURRENT_VERSION As Short = VERSION_1

    Friend nPeriod As enuPeriodicity

    Friend nRealLine As Byte

    Friend lTag As Integer = -1

    Friend nChartZone As enuPCDChartZone

    Friend nCompression As Short

    Friend sTPExchange As String = ""

    Private mbArc As Boolean
    Public Property Arc() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try

                Return mbArc

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
                ' After logging, control falls past End Try and the getter returns False.
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal bValue As Boolean)
            mbArc = bValue

            ' Setting True switches the graph type to arc; setting False leaves the graph type as
            ' it was.
            If bValue Then
                Me.mnGraphType = enuGraphType.enuGraphTypeArc
            End If

        End Set
    End Property

    Friend bShowAcrossTimeframes As Boolean

    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

        MyBase.FromBinary(oReader)

        Me.nPeriod = ByteToPeriodicity(oReader.ReadByte)
        Me.nRealLine = oReader.ReadByte
        Me.lTag = oReader.ReadInt32
        Me.nChartZone = CType(oReader.ReadInt32, enuPCDChartZone)
        Me.nCompression = oReader.ReadInt16
        Me.sTPExchange = oReader.ReadString()

        Me.bShowAcrossTimeframes = CBool(oReader.ReadInt16)

    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)

        MyBase.ToBinary(oWriter)

        oWriter.Write(PeriodicityToByte(Me.nPeriod))
        oWriter.Write(Me.nRealLine)
        oWriter.Write(Me.lTag)
        oWriter.Write(CInt(Me.nChartZone))
        oWriter.Write(Me.nCompression)
        oWriter.Write(Me.sTPExchange)

        oWriter.Write(CShort(Me.bShowAcrossTimeframes))

    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        ' The expected type depends on mbArc, so Arc must be set before this check is relied on.
        If mbArc Then
            Return (mnGraphType = enuGraphType.enuGraphTypeArc)
        Else
            Return (mnGraphType = enuGraphType.enuGraphTypeEllipse)
        End If
    End Function

End Class
