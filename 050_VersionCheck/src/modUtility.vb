Option Strict On
Option Explicit On

Imports System.IO
Imports System.Reflection

''' <summary>
''' File and assembly helpers of the version checks.
''' </summary>
Public Module modUtility

    ''' <summary>
    ''' The program's folder, without a trailing separator.
    ''' </summary>
    Public Function AppPath() As String
        Return Path.GetDirectoryName(GetType(modUtility).Assembly.Location)
    End Function

    Public Function FileExists(ByVal sFile As String) As Boolean
        Return File.Exists(sFile)
    End Function

    ''' <summary>
    ''' True when the file is a .NET assembly.
    ''' </summary>
    Public Function IsValidTypeLibNET(ByVal sFile As String) As Boolean
        Try
            AssemblyName.GetAssemblyName(sFile)
            Return True
        Catch ex As BadImageFormatException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The assembly version of a .NET assembly file.
    ''' </summary>
    Public Function GetAssemblyVersion(ByVal sFile As String) As String
        Return AssemblyName.GetAssemblyName(sFile).Version.ToString
    End Function

    ''' <summary>
    ''' Looks for the assembly file sFileName (e.g. "Foo.dll") in the global assembly cache folders
    ''' of the running framework; sVersion gets the highest version found there.
    ''' </summary>
    Public Function IsAssemblyInGAC(ByVal sFileName As String, ByRef sVersion As String) As Boolean
        Dim sName As String = Path.GetFileNameWithoutExtension(sFileName)
        Dim oBest As Version = Nothing
        Dim sRuntimeDir As String = Path.GetDirectoryName(GetType(Object).Assembly.Location)
        Dim sWinDir As String = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
        Dim asRoots As New List(Of String) From {Path.Combine(Path.GetDirectoryName(sRuntimeDir), "gac")}

        If sWinDir <> "" Then
            asRoots.Add(Path.Combine(sWinDir, "assembly"))
            asRoots.Add(Path.Combine(sWinDir, Path.Combine("Microsoft.NET", "assembly")))
        End If

        For Each sRoot As String In asRoots
            If Directory.Exists(sRoot) Then
                ' Windows: <root>\GAC_*\<name>\<version>_<culture>_<token>\<file>;
                ' Mono: <root>\<name>\<version>_<culture>_<token>\<file>.
                Dim asNameDirs As New List(Of String)(Directory.GetDirectories(sRoot, sName))
                For Each sCache As String In Directory.GetDirectories(sRoot, "GAC*")
                    asNameDirs.AddRange(Directory.GetDirectories(sCache, sName))
                Next
                For Each sNameDir As String In asNameDirs
                    For Each sVerDir As String In Directory.GetDirectories(sNameDir)
                        Dim oVer As Version = Nothing
                        Dim sDir As String = Path.GetFileName(sVerDir)
                        ' Folders of .NET 4 carry a "v4.0_" prefix.
                        If sDir.StartsWith("v4.0_") Then sDir = sDir.Substring(5)
                        If File.Exists(Path.Combine(sVerDir, sFileName)) AndAlso Version.TryParse(sDir.Split("_"c)(0), oVer) Then
                            If oBest Is Nothing OrElse oVer > oBest Then oBest = oVer
                        End If
                    Next
                Next
            End If
        Next

        If oBest Is Nothing Then Return False
        sVersion = oBest.ToString
        Return True
    End Function

End Module
