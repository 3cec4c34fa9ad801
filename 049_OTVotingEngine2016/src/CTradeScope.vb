Option Explicit On

Imports System.IO
Imports OTUtility2016

' A trade scope: a named settings database (AppPath\TradeScope\<name>.otd, table INI) that the
' program lists when it is enabled.
Public Class CTradeScope

    Private Const SECTION As String = "TradeScope"

    Public ReadOnly Property Name As String
    Public ReadOnly Property Path As String
    Public Property Enabled As Boolean

    ' sFolder is the folder of the scope files (AppPath\TradeScope when empty); with bEnabled a new
    ' scope starts enabled.
    Public Sub New(ByVal sName As String, ByVal sFolder As String, ByVal bEnabled As Boolean)
        Name = sName
        If sFolder = "" Then sFolder = IO.Path.Combine(modAppUtils.AppPath(), "TradeScope")
        Path = IO.Path.Combine(sFolder, sName & ".otd")
        Enabled = bEnabled
    End Sub

    Public Sub LoadSettings()
        If Not File.Exists(Path) Then Exit Sub
        Using oIni As New CIni(Path, INI_TABLE)
            Enabled = oIni.LoadBoolean(SECTION, "Enabled", Enabled)
        End Using
    End Sub

End Class
