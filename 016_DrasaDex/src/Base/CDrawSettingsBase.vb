Imports System.IO

' Saved settings of a drawing tool: a header (graph type, version) then each level's fields, written and read
' in the same order by ToBinary/FromBinary.
Public MustInherit Class CDrawSettingsBase

    ' Property ids of Get/SetProperties shared by the tools.
    Public Enum enuGraphPropID As Short
        enuLineStyle = 100
        enuLineWidth = 101
        enuColor = 102
        enuX1 = 103
        enuPointTime1 = 103
        enuX2 = 104
        enuPointTime2 = 104
        enuY1 = 105
        enuPointValue1 = 105
        enuY2 = 106
        enuPointValue2 = 106
        enuTag = 107
        enuEnabled = 109
        enuGripDragging = 113
        enuIsLinked = 114
        enuChartZone = enuGraphProp.enuGraphPropChartZone
        enuPCDChartZone = enuGraphProp.enuGraphPropChartZone
        enuPeriod = enuGraphProp.enuGraphPropDataPeriod
        enuCompression = enuGraphProp.enuGraphPropDataCompression
        enuType = enuGraphProp.enuGraphType
        enuExchange = enuGraphProp.enuGraphTPExchange
        enuTPExchange = enuGraphProp.enuGraphTPExchange
        enuShowAcrossTimeframes = enuGraphProp.enuGraphPropShowAcrossAllTimeframes
    End Enum

    Protected mnGraphType As enuGraphType
    Protected mnVersion As Short

    Public Property GraphType() As enuGraphType
        Get
            Return mnGraphType
        End Get
        Set(ByVal Value As enuGraphType)
            mnGraphType = Value
        End Set
    End Property

    ' True when mnGraphType is a type these settings belong to.
    Protected MustOverride Function CheckGraphType() As Boolean

    Protected Overridable Sub FromBinary(ByVal oReader As BinaryReader)
        mnGraphType = CType(oReader.ReadInt32(), enuGraphType)
        mnVersion = oReader.ReadInt16()
    End Sub

    Protected Overridable Sub ToBinary(ByVal oWriter As BinaryWriter)
        oWriter.Write(CInt(mnGraphType))
        oWriter.Write(mnVersion)
    End Sub

    Public Function WriteToBinary() As Byte()
        Using oStream As New MemoryStream(), oWriter As New BinaryWriter(oStream)
            ToBinary(oWriter)
            oWriter.Flush()
            Return oStream.ToArray()
        End Using
    End Function

    ' Loads what WriteToBinary wrote; nothing to load leaves the settings as they are. Settings of another
    ' graph type are refused before any field changes.
    Public Sub LoadFromBinary(ByVal abySettings() As Byte)
        If abySettings Is Nothing OrElse abySettings.Length = 0 Then Exit Sub
        Using oStream As New MemoryStream(abySettings), oReader As New BinaryReader(oStream)
            Dim nOldType As enuGraphType = mnGraphType
            mnGraphType = CType(oReader.ReadInt32(), enuGraphType)
            If Not CheckGraphType() Then
                Dim nFound As enuGraphType = mnGraphType
                mnGraphType = nOldType
                Throw New InvalidDataException("Settings of graph type " & nFound.ToString() & " do not fit " & Me.GetType().Name)
            End If
            oStream.Position = 0
            FromBinary(oReader)
        End Using
    End Sub

    ' A periodicity in one byte: its value as a signed byte.
    Protected Shared Function PeriodicityToByte(ByVal nPeriod As enuPeriodicity) As Byte
        Return CByte(CInt(nPeriod) And &HFF)
    End Function
    Protected Shared Function ByteToPeriodicity(ByVal nByte As Byte) As enuPeriodicity
        Return CType(If(nByte > 127, CInt(nByte) - 256, CInt(nByte)), enuPeriodicity)
    End Function

End Class
