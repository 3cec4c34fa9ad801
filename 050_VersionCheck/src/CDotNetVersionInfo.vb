Option Strict On
Option Explicit On

Imports Microsoft.Win32

''' <summary>
''' Which .NET Framework versions are installed, and their service pack levels, as the framework
''' setup records them under HKEY_LOCAL_MACHINE.
''' </summary>
Public Class CDotNetVersionInfo

    Public Enum FrameworkVersion
        Fx10
        Fx11
        Fx20
        Fx30
        Fx35
        Fx40
    End Enum

    Private Const NDP_KEY As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\"

    ''' <summary>
    ''' Setup key, the value that is 1 (or present, for 1.0) when installed, and the service pack value.
    ''' </summary>
    Private Shared Function SetupKey(ByVal nVersion As FrameworkVersion, ByRef sInstallValue As String, ByRef sSPValue As String) As String
        sInstallValue = "Install"
        sSPValue = "SP"
        Select Case nVersion
            Case FrameworkVersion.Fx10
                sInstallValue = "3705"
                sSPValue = ""
                Return "SOFTWARE\Microsoft\.NETFramework\Policy\v1.0"
            Case FrameworkVersion.Fx11
                Return NDP_KEY & "v1.1.4322"
            Case FrameworkVersion.Fx20
                Return NDP_KEY & "v2.0.50727"
            Case FrameworkVersion.Fx30
                sInstallValue = "InstallSuccess"
                Return NDP_KEY & "v3.0\Setup"
            Case FrameworkVersion.Fx35
                Return NDP_KEY & "v3.5"
            Case Else
                sSPValue = "Servicing"
                Return NDP_KEY & "v4\Full"
        End Select
    End Function

    Private Shared Function ReadValue(ByVal sKey As String, ByVal sValue As String) As Object
        If sValue = "" Then Return Nothing
        Using oKey As RegistryKey = Registry.LocalMachine.OpenSubKey(sKey, False)
            If oKey Is Nothing Then Return Nothing
            Return oKey.GetValue(sValue)
        End Using
    End Function

    Public Shared Function GetFrameworkName(ByVal nVersion As FrameworkVersion) As String
        Select Case nVersion
            Case FrameworkVersion.Fx10 : Return ".NET Framework 1.0"
            Case FrameworkVersion.Fx11 : Return ".NET Framework 1.1"
            Case FrameworkVersion.Fx20 : Return ".NET Framework 2.0"
            Case FrameworkVersion.Fx30 : Return ".NET Framework 3.0"
            Case FrameworkVersion.Fx35 : Return ".NET Framework 3.5"
            Case Else : Return ".NET Framework 4"
        End Select
    End Function

    ''' <summary>
    ''' Version 4 also counts as installed when this program runs on a version 4 runtime.
    ''' </summary>
    Public Shared Function IsInstalled(ByVal nVersion As FrameworkVersion) As Boolean
        Dim sInstall As String = Nothing
        Dim sSP As String = Nothing
        Dim oValue As Object = ReadValue(SetupKey(nVersion, sInstall, sSP), sInstall)

        If nVersion = FrameworkVersion.Fx40 AndAlso Environment.Version.Major = 4 Then Return True
        If nVersion = FrameworkVersion.Fx10 Then Return oValue IsNot Nothing
        Return oValue IsNot Nothing AndAlso oValue.ToString = "1"
    End Function

    ''' <summary>
    ''' oList gets, for each installed version, its service pack level (-1 where setup records none).
    ''' </summary>
    Public Shared Sub GetAllInstalledFrameworkSPLevel(ByRef oList As SortedList)
        Dim sInstall As String = Nothing
        Dim sSP As String = Nothing

        oList = New SortedList
        For Each nVersion As FrameworkVersion In [Enum].GetValues(GetType(FrameworkVersion))
            If IsInstalled(nVersion) Then
                Dim oValue As Object = ReadValue(SetupKey(nVersion, sInstall, sSP), sSP)
                oList.Add(nVersion, If(oValue Is Nothing, -1, CInt(oValue)))
            End If
        Next
    End Sub

End Class
