' Stores the settings of an equity-curve graph: chart zone, periodicity, compression, exchange
' text and, for each plotted method, a color, line style and line width. The per-method values sit
' in three parallel arrays indexed by method number and exposed through indexed properties.
' FromBinary sizes those arrays from the count it reads and then fills them. ToBinary writes
' mnNumMethods entries back in the same layout.
Option Strict On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

Public Class CDrawSettingsEquityCurve
    Inherits CDrawSettingsBase

    Private Const VERSION_1 As Short = 1

    Private Const CURRENT_VERSION As Short = VERSION_1

    Public nPeriodicity As enuPeriodicity
    Public nCompression As Short

    Public sTPExchange As String
    Public nChartZone As enuPCDChartZone

    ''' <summary>
    ''' Starts at 0. The arrays are allocated only inside FromBinary, so the indexed properties need
    ''' a load with a positive count before use.
    ''' </summary>
    Private mnNumMethods As Integer

    Private manColor() As Integer
    Private manLineWidth() As Short
    Private manLineStyle() As enuLineStyle

    ''' <summary>
    ''' Maps method numbers 0 to 6 to fixed colors and any other number to black, each passed
    ''' through CGDIPlus.ReverseColor.
    ''' </summary>
    Private Function DefaultColor(ByVal nMethod As Integer) As Integer

        Select Case nMethod
            Case 0
                Return CGDIPlus.ReverseColor(System.Drawing.Color.Blue.ToArgb)
            Case 1
                Return CGDIPlus.ReverseColor(System.Drawing.Color.Fuchsia.ToArgb)
            Case 2
                Return CGDIPlus.ReverseColor(System.Drawing.Color.Maroon.ToArgb)
            Case 3
                Return CGDIPlus.ReverseColor(System.Drawing.Color.DarkGreen.ToArgb)
            Case 4
                Return CGDIPlus.ReverseColor(System.Drawing.Color.Crimson.ToArgb)
            Case 5
                Return CGDIPlus.ReverseColor(System.Drawing.Color.Orange.ToArgb)
            Case 6
                Return CGDIPlus.ReverseColor(System.Drawing.Color.FromArgb(-8339408).ToArgb)
            Case Else
                Return CGDIPlus.ReverseColor(System.Drawing.Color.Black.ToArgb)
        End Select

    End Function

    ''' <summary>
    ''' As the default property, it lets an instance be indexed directly by method number. When the
    ''' filter accepts an exception in the getter, the exception is logged and 0 is returned.
    ''' </summary>
    Default Public Property Color(ByVal nMethod As Integer) As Integer
        Get

            Dim sNativeStack As String = String.Empty
            Try

                Return manColor(nMethod)

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try

        End Get
        Set(ByVal nValue As Integer)

            manColor(nMethod) = nValue

        End Set
    End Property

    Public Property LineWidth(ByVal nMethod As Integer) As Short
        Get

            Dim sNativeStack As String = String.Empty
            Try

                Return manLineWidth(nMethod)

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try

        End Get
        Set(ByVal nLineWidth As Short)

            manLineWidth(nMethod) = nLineWidth

        End Set
    End Property

    Public Property LineStyle(ByVal nMethod As Integer) As enuLineStyle
        Get

            Dim sNativeStack As String = String.Empty
            Try

                Return manLineStyle(nMethod)

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try

        End Get
        Set(ByVal nLineStyle As enuLineStyle)

            manLineStyle(nMethod) = nLineStyle

        End Set
    End Property

    Public Sub New()
        MyBase.mnVersion = CURRENT_VERSION
        MyBase.mnGraphType = enuGraphType.enuGraphTypeEquityCurve
    End Sub

    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

        Dim i As Integer
        Dim nNumMethods As Integer

        MyBase.FromBinary(oReader)

        ' The method count comes first, but the arrays are sized only after the header fields
        ' below have been read.
        nNumMethods = oReader.ReadInt32

        Me.nChartZone = CType(oReader.ReadInt32(), enuPCDChartZone)

        ' Here periodicity is stored as a full Int32, not through the one-byte conversion used by
        ' the drawing settings.
        Me.nPeriodicity = CType(oReader.ReadInt32, enuPeriodicity)
        Me.nCompression = oReader.ReadInt16

        Me.sTPExchange = oReader.ReadString()

        ' ReDim without Preserve discards earlier entries, and every slot up to the new count is
        ' then read. A smaller or equal count reuses the old arrays, and entries past the count
        ' are not written back. For example, a first load with count 3 allocates indices 0 to 2.
        If nNumMethods > mnNumMethods Then
            ReDim manColor(nNumMethods - 1)
            ReDim manLineWidth(nNumMethods - 1)
            ReDim manLineStyle(nNumMethods - 1)
        End If

        For i = 0 To nNumMethods - 1
            manColor(i) = oReader.ReadInt32
            manLineStyle(i) = CType(oReader.ReadInt32, enuLineStyle)
            manLineWidth(i) = oReader.ReadInt16
            ' A stored width of 0 is raised to 1; any other stored width passes through unchanged.
            If manLineWidth(i) = 0 Then manLineWidth(i) = 1
        Next i

        mnNumMethods = nNumMethods

    End Sub

    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)

        Dim i As Integer

        MyBase.ToBinary(oWriter)

        ' Each method takes 10 bytes (Int32 color, Int32 style, Int16 width) after 14 bytes of
        ' header fields and the exchange string, so three methods add 30 bytes.
        oWriter.Write(Me.mnNumMethods)

        oWriter.Write(CInt(Me.nChartZone))

        oWriter.Write(CInt(nPeriodicity))
        oWriter.Write(nCompression)

        oWriter.Write(Me.sTPExchange)

        For i = 0 To mnNumMethods - 1
            oWriter.Write(manColor(i))
            oWriter.Write(CInt(manLineStyle(i)))
            oWriter.Write(manLineWidth(i))
        Next i

    End Sub

    Protected Overrides Function CheckGraphType() As Boolean
        Return MyBase.mnGraphType = enuGraphType.enuGraphTypeEquityCurve
    End Function

End Class
