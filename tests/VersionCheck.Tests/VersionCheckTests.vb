Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports VersionCheck
Imports Xunit

' Runs the checks of modMain on a folder laid out here; needs MONO_IOMAP=all under Mono (the
' program's paths use "\").
Public Class VersionCheckTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own root and the files it
    ''' copies there never meet an earlier test's.
    ''' </summary>
    Private ReadOnly msRoot As String = Path.Combine(Path.GetTempPath(), "vcheck" & Guid.NewGuid.ToString("N"))

    ''' <summary>
    ''' Finds the shared field of VersionCheck.modGlobals by name through reflection and sets it
    ''' with Nothing as the target; a misspelt name makes GetField return Nothing and the call
    ''' throw.
    ''' </summary>
    Private Sub SetGlobal(sName As String, sValue As String)
        GetType(modMain).Assembly.GetType("VersionCheck.modGlobals").GetField(sName).SetValue(Nothing, sValue)
    End Sub

    ' Lays out the reference INI under the program's settings folder and returns the report after
    ' oCheck has run.
    Private Function RunCheck(sIni As String, oCheck As Action) As String
        ' The report path comes from AppPath() as it stands at this call, before gsAppPath is
        ' changed below.
        Dim sReport As String = Path.Combine(AppPath(), "otclnlog.txt")
        Directory.CreateDirectory(Path.Combine(msRoot, "Database"))
        File.WriteAllText(Path.Combine(msRoot, "Database", "otcln.ini"), sIni)
        SetGlobal("gsAppPath", msRoot)
        ' Deleting any old report makes the text read back come from this run alone; if oCheck
        ' writes no report, ReadAllText throws and the test fails.
        If File.Exists(sReport) Then File.Delete(sReport)
        oCheck()
        Return File.ReadAllText(sReport)
    End Function

    <Fact>
    Public Sub CompareFileVersions_ReportsFoundVersionAndMismatch()
        Dim sProduct As String = Path.Combine(msRoot, "Product")
        ' The xUnit assertion DLL is a real managed assembly with a version, so copies of it give
        ' known versions to check against.
        Dim sSource As String = GetType(Assert).Assembly.Location
        Dim oVer As Version = AssemblyName.GetAssemblyName(sSource).Version
        Directory.CreateDirectory(sProduct)
        File.Copy(sSource, Path.Combine(sProduct, "a.dll"))
        File.Copy(sSource, Path.Combine(sProduct, "b.dll"))
        SetGlobal("gsProductDir", sProduct)

        ' b.dll differs from the installed file in the last part only.
        Dim sLog As String = RunCheck("[OTDIR]" & vbCrLf & "a.dll=" & oVer.ToString & vbCrLf &
                                      "b.dll=" & New Version(oVer.Major, oVer.Minor, oVer.Build, oVer.Revision + 1).ToString & vbCrLf &
                                      "c.dll=1.0.0.0" & vbCrLf,
                                      Sub() CompareFileVersions("OTDIR", False, New frmMain))
        ' Splitting on both CRLF and LF handles either line ending; blank rows are dropped.
        Dim asRows() As String = sLog.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)

        Assert.Contains(asRows, Function(s) s.StartsWith("current:") AndAlso s.Contains("a.dll") AndAlso s.Contains(oVer.ToString))
        Assert.Contains(asRows, Function(s) s.StartsWith("*error*") AndAlso s.Contains("b.dll"))
        ' A missing file is an error, and shows no .NET column of the file before it.
        Assert.Contains(asRows, Function(s) s.StartsWith("*error*") AndAlso s.Contains("c.dll") AndAlso s.Contains("N/A") AndAlso Not s.Contains("Yes"))
    End Sub

    ' A required build number above 32767 is compared like any other part: the older file is reported.
    <Fact>
    Public Sub CompareFileVersions_ComparesBuildNumbersAbove32767()
        ' InitError is given this test's root and the log name before the check runs.
        DrasaDex.modOTError.InitError(msRoot, "VCheck.log")
        Dim sProduct As String = Path.Combine(msRoot, "Product")
        Dim sSource As String = GetType(Assert).Assembly.Location
        Dim oVer As Version = AssemblyName.GetAssemblyName(sSource).Version
        Directory.CreateDirectory(sProduct)
        File.Copy(sSource, Path.Combine(sProduct, "a.dll"))
        SetGlobal("gsProductDir", sProduct)
        ' The required version is Major.Minor.40000.0, whose build is above Int16's 32767; the
        ' test relies on the copied DLL's build being below 40000, so the file counts as older.
        Dim sLog As String = RunCheck("[OTDIR]" & vbCrLf & "a.dll=" & New Version(oVer.Major, oVer.Minor, 40000, 0).ToString & vbCrLf,
                                      Sub() CompareFileVersions("OTDIR", False, New frmMain))
        ' "*error*" has 7 characters and is padded to 12, then a tab and the file name, matching
        ' the report's column layout.
        Assert.Contains("*error*".PadRight(12) & vbTab & "a.dll", sLog)
    End Sub

    <Fact>
    Public Sub GetRegistryValues_LogsTheEntrysValue()
        ' A fresh key name under HKEY_CURRENT_USER keeps repeated runs from reading each other's
        ' values.
        Dim sKey As String = "Software\VCheckTest" & Guid.NewGuid.ToString("N")
        Using oKey As RegistryKey = Registry.CurrentUser.CreateSubKey(sKey)
            oKey.SetValue("Colour", "blue-green")
        End Using
        Try
            ' The INI entry gives the whole key path, with the value name as its last segment.
            Dim sLog As String = RunCheck("[REG]" & vbCrLf & "Colour=HKEY_CURRENT_USER\" & sKey & "\Colour" & vbCrLf,
                                          Sub() GetRegistryValues("REG", False))
            Assert.Contains(vbTab & vbTab & "blue-green", sLog)
        Finally
            ' Finally removes the test key even when an assertion fails.
            Registry.CurrentUser.DeleteSubKeyTree(sKey)
        End Try
    End Sub

    <Fact>
    Public Sub ReadURL_WithDisableDSLCertificate_LeavesTheProcessCertificateCheck()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "vcheck" & Guid.NewGuid.ToString("N") & ".txt")
        ' This callback rejects every certificate; it is installed for the whole process so the
        ' test can see whether ReadURL replaces it.
        Dim oCheck As New System.Net.Security.RemoteCertificateValidationCallback(Function(oSender, oCert, oChain, nErrors) False)
        File.WriteAllText(sFile, "page")
        System.Net.ServicePointManager.ServerCertificateValidationCallback = oCheck
        Try
            Dim oInet As New CInet With {.DisableDSLCertificate = True, .ConnectionTimeout = 30}
            Dim bError As Boolean
            ' A file: URI lets ReadURL fetch the page without a network.
            Assert.Equal("page", oInet.ReadURL(New Uri(sFile).AbsoluteUri, bError))
            Assert.False(bError)
            ' Assert.Same checks reference identity, so even an equivalent new callback would
            ' fail.
            Assert.Same(oCheck, System.Net.ServicePointManager.ServerCertificateValidationCallback)
        Finally
            ' Clearing the callback restores default certificate checks for other tests in the
            ' process.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = Nothing
            File.Delete(sFile)
        End Try
    End Sub

End Class
