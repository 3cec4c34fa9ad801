Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Display Settings interface implementation for the core object library.
''' </summary>
Friend Class CNSDisplaySettings
    Implements INSDisplaySettings

    Private moIni As CIni

    ''' <summary>
    ''' Constructor that will be used in the core library
    ''' </summary>
    Public Sub New(ByVal oIni As CIni)
        moIni = oIni
    End Sub

    ''' <summary>
    ''' Clean up.
    ''' </summary>
    Public Sub Dispose()
        ' After this, any of the three lookups dereferences Nothing and throws
        ' NullReferenceException.
        moIni = Nothing
    End Sub

    ''' <summary>
    ''' Interface implementation.
    ''' </summary>
    ''' <returns>Integer representing the color</returns>
    Private Function INSDisplaySettings_LineColor(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultColor As Integer) As Integer Implements INSDisplaySettings.LineColor
        ' The supplied default colour is returned when the setting is absent.
        INSDisplaySettings_LineColor = moIni.LoadData(sSection, sItem, nDefaultColor)
    End Function

    ''' <summary>
    ''' Interface implementation.
    ''' </summary>
    Private Function INSDisplaySettings_LineStyle(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineStyle As enuLineStyle) As enuLineStyle Implements INSDisplaySettings.LineStyle
        ' The default is passed as an Integer, and the loaded value is converted back to
        ' enuLineStyle implicitly, which Option Strict Off allows.
        INSDisplaySettings_LineStyle = moIni.LoadData(sSection, sItem, CInt(nDefaultLineStyle))
    End Function

    ''' <summary>
    ''' Interface implementation.
    ''' </summary>
    ''' <returns>Returns a short integer</returns>
    Private Function INSDisplaySettings_LineWidth(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineWidth As Short) As Short Implements INSDisplaySettings.LineWidth
        ' The loaded value is narrowed to Short by implicit conversion, allowed because Option
        ' Strict is Off.
        INSDisplaySettings_LineWidth = moIni.LoadData(sSection, sItem, nDefaultLineWidth)
    End Function

End Class
