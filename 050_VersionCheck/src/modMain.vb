''' <summary>
''' Writes a plain-text diagnostic log of the installed environment, driven by sections of the
''' otcln.ini file under gsAppPath\Database. GetLists loads a section into a SortedList.
''' GetRegistryValues, CompareFileVersions and UpdateINIFile then walk that list, and eLog appends
''' every line to otclnlog.txt. GetProductInfo must run before CompareFileVersions, because it fills
''' the three module-level version strings that replace the placeholders "MainVer", "VB6MainVer" and
''' "InteropVer"; until then those strings are Nothing. Most routines catch only exceptions that
''' FilterNativeException accepts and pass them to LogError, and GetProductInfo has no handler, so
''' its errors reach the caller.
''' </summary>
Public Module modMain

  ''' <summary>
  ''' Numbered 0 to 15 plus 99 for a custom pointer, the same numbering as the classic VB
  ''' MousePointer property.
  ''' </summary>
  Public Enum enuMousePointers
    enuDefault = 0
    enuArrow = 1
    enuCrossHair = 2
    enuIBeam = 3
    enuIconPointer = 4
    enuSizePointer = 5
    enuSizeNESW = 6
    enuSizeNS = 7
    enuSizeNWSE = 8
    enuSizeWE = 9
    enuUpArrow = 10
    enuHourGlass = 11
    enuNoDrop = 12
    enuArrowHourGlass = 13
    enuArrowQuestion = 14
    enuSizeAll = 15
    enuCustom = 99
  End Enum

  Public gbAutoTesting As Boolean = False
  Public gnInternetTimeout As Integer = 10

  Private msVB6MainVer As String
  Private msMainVer As String
  Private msInteropVer As String

  ''' <summary>
  ''' Stores the given engine in the shared goDBEngine without checking it, so Nothing is stored as
  ''' given.
  ''' </summary>
  <System.CLSCompliant(False)> _
  Public Sub SetDBEngine(ByVal oDBEngine As DAO.DBEngine)
    Dim sProc As String = String.Empty
    Try

      goDBEngine = oDBEngine

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      ' The catch runs only when FilterNativeException accepts the exception; it fills sProc with
      ' native stack text, which is appended to the managed stack trace. Any other exception
      ' propagates to the caller.
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub

  ''' <summary>
  ''' Logs the executable path of each running process, one per line; DebuggerStepThrough makes the
  ''' debugger step over this method.
  ''' </summary>
  <System.Diagnostics.DebuggerStepThrough()> _
  Public Sub LogRunningProcesses()
    Dim aProcessList As Process()
    Dim nIndex As Integer
    Dim sTitle As String
    Dim sProc As String = String.Empty

    Try

      aProcessList = System.Diagnostics.Process.GetProcesses()

      For nIndex = 0 To aProcessList.GetLength(0) - 1

        Try
          ' Reading MainModule throws for processes this one cannot inspect, such as protected
          ' system processes; those get an empty title and are skipped rather than ending the
          ' loop.
          sTitle = aProcessList(nIndex).MainModule.FileName
        Catch ex As Exception
          sTitle = ""
        End Try

        If sTitle <> "" Then

          eLog(sTitle)
        End If

      Next nIndex

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub

  ''' <summary>
  ''' Loads one INI section into a SortedList keyed by entry name. When bKeys is True, oKeys
  ''' receives that list's sorted key list, so oKeys(i) and GetByIndex(i) describe the same entry;
  ''' when bKeys is False, oKeys is left as passed. If an exception is caught, the function returns
  ''' Nothing.
  ''' </summary>
  Public Function GetLists(ByVal sSection As String, ByVal bKeys As Boolean, ByRef oKeys As System.Collections.IList) As SortedList
    Dim oList As SortedList
    Dim sIniFile As String
    Dim sProc As String = String.Empty

    Try

      sIniFile = gsAppPath & "\Database\otcln.ini"
      oList = CIni.LoadSectionFromIni(sIniFile, sSection, "")
      If bKeys Then
        oKeys = oList.GetKeyList
      End If
      GetLists = oList

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Function

  ''' <summary>
  ''' Maps a root-hive name to the matching Registry hive and reads one value read-only. An unknown
  ''' root name or a missing subkey returns the sentinel "not found", which callers compare against.
  ''' A missing value name returns Nothing, and a null sKey reads the key's default (unnamed) value.
  ''' </summary>
  Public Function ReadRegistry(ByVal sMainKey As String, ByVal sSubKey As String, ByVal sKey As String) As String
    Dim sProc As String = String.Empty
    Dim objRegistryKey As Microsoft.Win32.RegistryKey = Nothing
    Dim sKeyValue As String = Nothing

    Try

      Select Case sMainKey
        Case "HKEY_CLASSES_ROOT"
          objRegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sSubKey, False)
        Case "HKEY_CURRENT_USER"
          objRegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(sSubKey, False)
        Case "HKEY_LOCAL_MACHINE"
          objRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sSubKey, False)
        Case "HKEY_USERS"
          objRegistryKey = Microsoft.Win32.Registry.Users.OpenSubKey(sSubKey, False)
        Case "HKEY_PERFORMANCE_DATA"
          objRegistryKey = Microsoft.Win32.Registry.PerformanceData.OpenSubKey(sSubKey, False)
        Case "HKEY_CURRENT_CONFIG"
          objRegistryKey = Microsoft.Win32.Registry.CurrentConfig.OpenSubKey(sSubKey, False)
        Case "HKEY_DYN_DATA"
          objRegistryKey = Microsoft.Win32.Registry.DynData.OpenSubKey(sSubKey, False)
      End Select

      If objRegistryKey Is Nothing Then
        sKeyValue = "not found"
      Else
        sKeyValue = CType(objRegistryKey.GetValue(sKey), String)
      End If

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try

    Return sKeyValue
  End Function

  Public Sub GetRegistryValues(ByVal sSection As String, ByVal bVersion As Boolean)
    Dim sFileVer As String
    Dim oKeys As System.Collections.IList
    Dim oList As SortedList
    Dim sValue As String
    Dim sEntry As String
    Dim nIndex As Integer
    Dim sMainKey As String
    Dim sSubKey As String
    Dim sKeyName As String
    Dim sMessage As String
    Dim sProc As String = String.Empty

    Try

      ' oKeys is not needed here because every entry is read by index from oList itself.
      oList = GetLists(sSection, False, oKeys)

      ' An empty section writes nothing at all, not even the header lines.
      If oList.Count = 0 Then

        Exit Sub
      End If

      If bVersion Then
        sMessage = " VERSIONS"
      Else
        sMessage = " ENTRIES"
      End If

      eLog("")
      eLog("-----------------------------------------CHECKING REGISTRY" & sMessage & "------------------------------------------")
      eLog("")

      For nIndex = 0 To oList.Count - 1
        sSubKey = ""
        sEntry = CType(oList.GetByIndex(nIndex), String)
        sValue = sEntry
        ' An entry has the form "ROOT\sub\key\name". The root is the text before the first
        ' backslash. Every later segment that ends in a backslash goes into the subkey, which
        ' keeps its trailing backslash, and the last segment is the value name. For
        ' "HKEY_LOCAL_MACHINE\SOFTWARE\A\B\X" the subkey is "SOFTWARE\A\B\". An entry with no
        ' backslash gives Mid a length of -1, which throws.
        sMainKey = Mid(sValue, 1, InStr(sValue, "\") - 1)
        sValue = Mid(sValue, InStr(sValue, "\") + 1)
        ' InStr returns a position, and any nonzero position counts as True, so the loop stops
        ' once no backslash remains.
        While InStr(sValue, "\")
          sSubKey = sSubKey & Mid(sValue, 1, InStr(sValue, "\"))
          sValue = Mid(sValue, InStr(sValue, "\") + 1)
        End While

        If bVersion Then
          ' In version mode, vbNullString reads the key's default value, which is treated as a
          ' file path whose version is then logged.
          sKeyName = ReadRegistry(sMainKey, sSubKey, vbNullString)

          If sKeyName = "not found" Then
            sFileVer = "N/A"
          Else
            sFileVer = System.Diagnostics.FileVersionInfo.GetVersionInfo(sKeyName).FileMajorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sKeyName).FileMinorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sKeyName).FileBuildPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sKeyName).FilePrivatePart
          End If

          eLog("Registry key " & sEntry)
          eLog(vbTab & vbTab & sKeyName & " = " & sFileVer)

        Else

          ' In entry mode, sValue now holds the last path segment, which is used as the value
          ' name.
          sKeyName = ReadRegistry(sMainKey, sSubKey, sValue)
          eLog(sEntry)
          eLog(vbTab & vbTab & sKeyName)
        End If

        eLog("")
      Next nIndex

      eLog("---------------------------------------END CHECKING REGISTRY" & sMessage & "----------------------------------------")
      eLog("")

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub

  ''' <summary>
  ''' Logs a table comparing each listed file's current version with its required version. The
  ''' section name selects the directory; a section not in the Select leaves sProgName as Nothing,
  ''' so paths start with a bare "\". The last column shows whether the file is a .NET type library
  ''' and whether it is in the GAC.
  ''' </summary>
  Public Sub CompareFileVersions(ByVal sSection As String, ByVal bOptionalFiles As Boolean, ByRef oForm As frmMain)
    Dim sProc As String = String.Empty
    Dim aVer() As String
    Dim aFInfo() As String
    Dim oKeys As System.Collections.IList
    Dim oList As SortedList
    Dim sVersion As String
    Dim sFileVer As String
    Dim nIndex As Integer
    Dim sFName As String
    Dim sDotNet As String
    Dim sProgName As String
    Dim sStatus As String
    Dim nFiles As Integer
    Dim j As Integer
    Dim bValidTypeLibNET As Boolean
    Dim bInGAC As Boolean

    Try

      Windows.Forms.Cursor.Current = Cursors.WaitCursor

      ' Keys are file names and values are required versions, paired by index.
      oList = GetLists(sSection, True, oKeys)

      If oList.Count = 0 Then

        Exit Sub
      End If

      nFiles = oList.Count

      Select Case sSection

        Case "WINSYSDIR"
          sProgName = gsWinSysDir
        Case "WINDIR"
          sProgName = gsWinDir
        Case "TEMPDIR"
          sProgName = gsTempDir
        Case "OTDIR"
          sProgName = gsProductDir
        Case "OTDIRDlls"
          sProgName = gsProductDir & "\Dlls"
        Case "PLUGINS"
          sProgName = gsProductDir & "\Plugins"
        Case "ROOTDIR"
          sProgName = gsWinDrive
        Case "MSADO"
          sProgName = gsCommonDir & "\microsoft shared\ADO"
        Case "SYSADO"
          sProgName = gsCommonDir & "\system\ado"
        Case "MSDAO"
          sProgName = gsCommonDir & "\microsoft shared\dao"
      End Select
      sProgName = sProgName & "\"

      eLog(" ")
      eLog("Beginning File Comparison [" & sProgName & "]: " & Now)
      eLog(nFiles & " Files to compare")
      eLog(" ")
      sStatus = "Result".PadRight(12)
      sFName = "FileName".PadRight(33)
      sFileVer = "Current Version".PadRight(20)
      sVersion = "Required Version".PadRight(20)
      ' PadRight never truncates, so this header and its dashes keep their full length.
      sDotNet = ".Net - DAC".PadRight(4)
      eLog(sStatus & vbTab & sFName & sFileVer & sVersion & sDotNet)
      sStatus = "------".PadRight(12)
      sFName = "--------".PadRight(33)
      sFileVer = "---------------".PadRight(20)
      sVersion = "----------------".PadRight(20)
      sDotNet = "----------".PadRight(4)
      eLog(sStatus & vbTab & sFName & sFileVer & sVersion & sDotNet)

      ' Cleared so the header dashes are not carried into the first row.
      sDotNet = ""

      For nIndex = 0 To nFiles - 1
        sFName = CType(oKeys(nIndex), String)
        ' Files whose name contains that text are skipped entirely: no status update and no log
        ' row.
        If sFName.Contains("TradeScope") = False Then

          oForm.lblstatus1.Text = sFName
          oForm.Refresh()
          sVersion = CType(oList.GetByIndex(nIndex), String)

          ' Placeholder values stand for the product's own versions worked out by GetProductInfo.
          If sVersion = "MainVer" Then
            sVersion = msMainVer
          ElseIf sVersion = "VB6MainVer" Then
            sVersion = msVB6MainVer
          ElseIf sVersion = "InteropVer" Then
            sVersion = msInteropVer
          End If

          If FileExists(sProgName & sFName) Then

            ' Non-.NET files report their Win32 file version. For .NET assemblies found in the
            ' GAC, sFileVer gets a value only through the IsAssemblyInGAC call; otherwise
            ' GetAssemblyVersion reads it from the file.
            If IsValidTypeLibNET(sProgName & sFName) = False Then

              sFileVer = System.Diagnostics.FileVersionInfo.GetVersionInfo(sProgName & sFName).FileMajorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sProgName & sFName).FileMinorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sProgName & sFName).FileBuildPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sProgName & sFName).FilePrivatePart

              sDotNet = " No"
              bInGAC = False

            Else

              bInGAC = True

              If IsAssemblyInGAC(sFName, sFileVer) = True Then

                bValidTypeLibNET = True
                sDotNet = " Yes - Yes"

              Else

                sFileVer = GetAssemblyVersion(sProgName & sFName)
                bValidTypeLibNET = False
                sDotNet = " Yes - No"

              End If

            End If
          Else

            sFileVer = "N/A"
            sDotNet = ""
          End If

          If sFileVer <> "N/A" Then

            aVer = Split(sFileVer, ".")
            aFInfo = Split(sVersion, ".")

            sStatus = "current:"
            j = 0
            For j = 0 To UBound(aVer)

              If IsNumeric(aVer(j)) Then

                ' Each part is compared as a number; build numbers can exceed 32767.
                If CType(aVer(j), Int32) < CType(aFInfo(j), Int32) Then

                  sStatus = "*error*"
                  Exit For
                Else

                  If CType(aVer(j), Int32) > CType(aFInfo(j), Int32) Then

                    sStatus = "newer:"
                    Exit For
                  End If
                End If
              Else
                ' A non-numeric part of the current version counts as a failed check.
                sStatus = "*error*"
                Exit For
              End If
            Next

          Else

            ' A missing file is always reported as an error.
            sStatus = "*error*"
          End If

          ' Padding fixes the column widths, but longer values push the later columns right.
          sStatus = sStatus.PadRight(12)
          sFName = sFName.PadRight(33)
          sFileVer = sFileVer.PadRight(20)
          sVersion = sVersion.PadRight(20)

          'If we are interested only in checking the existence of files present both in the ini and in the hd, this will pass the retarded logic.
          If bOptionalFiles = False OrElse FileExists(sProgName & sFName) Then
            eLog(sStatus & vbTab & sFName & sFileVer & sVersion & sDotNet)
          End If

        End If

      Next nIndex

      Windows.Forms.Cursor.Current = Cursors.Default

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub

  ''' <summary>
  ''' Logs, for frameworks 1.0 through 4.0, whether each is installed and which service pack it has.
  ''' </summary>
  Public Sub CheckDotNetVersions()

    Dim sStr As String = ""
    Dim nVersion As CDotNetVersionInfo.FrameworkVersion
    Dim oList As SortedList
    Dim sProc As String = String.Empty

    Try

      Dim oVersions() As CDotNetVersionInfo.FrameworkVersion = { _
                                                                CDotNetVersionInfo.FrameworkVersion.Fx10, _
                                                                CDotNetVersionInfo.FrameworkVersion.Fx11, _
                                                                CDotNetVersionInfo.FrameworkVersion.Fx20, _
                                                                CDotNetVersionInfo.FrameworkVersion.Fx30, _
                                                                CDotNetVersionInfo.FrameworkVersion.Fx35, _
                                                                CDotNetVersionInfo.FrameworkVersion.Fx40}

      ' oList is passed uninitialised, so it must come back filled by this call, keyed by
      ' framework version with service-pack numbers as values.
      CDotNetVersionInfo.GetAllInstalledFrameworkSPLevel(oList)

      eLog(New String("-"c, 40) & "Checking .NET Installs" & New String("-"c, 40))
      eLog(" ")

      For Each nVersion In oVersions
        sStr = CDotNetVersionInfo.GetFrameworkName(nVersion) & "  -  "
        If CDotNetVersionInfo.IsInstalled(nVersion) Then
          sStr = sStr & "Installed"
          ' Both 0 and -1 are reported as no service pack; for example, a value of 1 gives
          ' "Installed, SP 1".
          If oList.ContainsKey(nVersion) AndAlso CType(oList(nVersion), Int32) <> 0 AndAlso CType(oList(nVersion), Int32) <> -1 Then
            sStr = sStr & ", SP " & oList(nVersion).ToString
          Else
            sStr = sStr & " (No service pack installed)"
          End If

        Else
          sStr = sStr & "Not Installed"
        End If
        eLog(sStr)
      Next
      eLog(" ")
      eLog(New String("-"c, 39) & "Done Checking .NET Installs" & New String("-"c, 38))

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub

  ''' <summary>
  ''' Rewrites the INI section so that each listed file's stored version matches the version found
  ''' on disk. This Select covers fewer sections than CompareFileVersions.
  ''' </summary>
  Public Sub UpdateINIFile(ByVal sSection As String, ByRef oForm As frmMain)
    Dim oKeys As System.Collections.IList
    Dim oList As SortedList
    Dim sFile As String
    Dim sFileInfo As String
    Dim sVer As String
    Dim nIndex As Integer
    Dim nFiles As Integer
    Dim sProgName As String
    Dim sProc As String = String.Empty

    Try

      Windows.Forms.Cursor.Current = Cursors.WaitCursor
      oList = GetLists(sSection, True, oKeys)
      If oList.Count = 0 Then Exit Sub
      nFiles = oList.Count

      Select Case sSection
        Case "WINSYSDIR"
          sProgName = gsWinSysDir
        Case "WINDIR"
          sProgName = gsWinDir
        Case "TEMPDIR"
          sProgName = gsTempDir
        Case "OTDIR"
          sProgName = gsProductDir
        Case "OTDIRDlls"
          sProgName = gsProductDir & "\Dlls"
        Case "ROOTDIR"
          sProgName = gsWinDrive
      End Select

      sProgName = sProgName & "\"

      eLog("File Comparison [" & sSection & "]: " & Now)
      eLog(nFiles & " Files to compare")
      eLog("File Version, Reference Version ")
      eLog("--------------")

      For nIndex = 0 To nFiles - 1
        sFile = CType(oKeys(nIndex), String)
        sFileInfo = CType(oList.GetByIndex(nIndex), String)

        oForm.lblstatus1.Text = sFile
        oForm.Refresh()

        If FileExists(sProgName & sFile) Then

          sVer = System.Diagnostics.FileVersionInfo.GetVersionInfo(sProgName & sFile).FileMajorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sProgName & sFile).FileMinorPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sProgName & sFile).FileBuildPart & "." & System.Diagnostics.FileVersionInfo.GetVersionInfo(sProgName & sFile).FilePrivatePart

        Else
          sVer = "N/A"
        End If

        If sVer <> sFileInfo And sVer <> "N/A" And sVer <> "" Then

          CIni.SaveStringToIni(gsAppPath & "\Database\otcln.ini", sSection, sFile, sVer)
        End If

      Next nIndex
      Windows.Forms.Cursor.Current = Cursors.Default

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub


  ''' <summary>
  ''' Opens, appends one line and closes on every call, so no file handle stays open between calls
  ''' and each line is on disk as soon as it is written.
  ''' </summary>
  Public Sub eLog(ByVal sMsg As String)
    Dim nFile As Integer
    Dim sProc As String = String.Empty

    Try

      ' Trim removes surrounding spaces, so the " " passed by callers writes an empty line.
      sMsg = Trim(sMsg)

      ' FreeFile supplies a file number not currently in use by this process.
      nFile = FreeFile()

      FileOpen(nFile, AppPath & "\otclnlog.txt", OpenMode.Append)

      PrintLine(nFile, sMsg)
      FileClose(nFile)

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub

  ''' <summary>
  ''' Reads the product's executable name, product name and project INI name from the GENERAL
  ''' section, then finds the install directory through the App Paths registry entry for that
  ''' executable. It derives the three module version strings from that executable's file version.
  ''' It has no handler, so any exception reaches the caller.
  ''' </summary>
  Friend Sub GetProductInfo(ByRef sProductExe As String, ByRef sProductName As String, ByRef sProductDir As String, ByRef sProductINI As String)

    Dim sMaj As String
    Dim sMin As String
    Dim sBld As String
    Dim sRev As String

    sProductExe = CIni.LoadStringFromIni(gsAppPath & "\Database\otcln.ini", "GENERAL", "PRODUCT", "")
    sProductName = CIni.LoadStringFromIni(gsAppPath & "\Database\otcln.ini", "GENERAL", "ProductName", "")
    sProductINI = CIni.LoadStringFromIni(gsAppPath & "\Database\otcln.ini", "GENERAL", "ProjectINI", "")

    msMainVer = "0.0.0.0"
    msVB6MainVer = "0.0.0.0"
    msInteropVer = "0.0.0.0"

    sProductDir = ReadRegistry("HKEY_LOCAL_MACHINE", "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\" & sProductExe, "Path")

    If LCase(sProductDir) <> "not found" Then

      Log("OmniTrader(" & sProductExe & ") - Directory found")
      Log(sProductDir)

      sMaj = System.Diagnostics.FileVersionInfo.GetVersionInfo(sProductDir & "\" & sProductExe).FileMajorPart
      sMin = System.Diagnostics.FileVersionInfo.GetVersionInfo(sProductDir & "\" & sProductExe).FileMinorPart
      sBld = System.Diagnostics.FileVersionInfo.GetVersionInfo(sProductDir & "\" & sProductExe).FileBuildPart
      sRev = System.Diagnostics.FileVersionInfo.GetVersionInfo(sProductDir & "\" & sProductExe).FilePrivatePart

      If IsValidTypeLibNET(sProductDir & "\" & sProductExe) Then
        msVB6MainVer = sMaj & "." & sBld & ".0." & IIf(sMin.Length = 1, sMin & "0", sMin).ToString & IIf(sBld.Length = 1, sBld & "0", sBld).ToString
        msMainVer = sMaj & "." & sMin & "." & sBld & "." & sRev
        msInteropVer = sMaj & "." & sBld & ".0.0"
      Else

        ' This branch takes the first digit of the revision as a version part, so a revision
        ' shorter than four digits is logged as a warning.
        If sRev.Length < 4 Then
          Log("Version issue!!!! Make sure that VB60.Revision is four digits. I.e. Major cannot be 0, and build number at least 10!")
        End If

        msVB6MainVer = sMaj & "." & sMin & "." & sBld & "." & sRev
        msMainVer = sMaj & "." & Mid(sRev, 1, 1) & "." & sMin & "." & sBld
        msInteropVer = sMaj & "." & sMin & ".0.0"
      End If

      If msMainVer = "0.0.0.0" Or msVB6MainVer = "0.0.0.0" Or msInteropVer = "0.0.0.0" Then

        Log("Unable To find default version")
      End If

    Else
      Log("OmniTrader Directory Not Found")
    End If
  End Sub

  ''' <summary>
  ''' Replaces occurrences of sChar inside sStr in place, with nCompareMode choosing binary or text
  ''' (case-insensitive) matching. With bAll, each pass rescans from the start, capped at 200
  ''' replacements: replacing "," with ",," in "a,b" keeps finding the first comma and stops after
  ''' 200 passes. Without bAll, scanning resumes after the inserted text, so "a,b" becomes "a,,b" in
  ''' one pass with no cap.
  ''' </summary>
  Public Sub ReplaceChar(ByRef sStr As String, ByVal sChar As String, ByVal sReplace As String, ByVal nCompareMode As CompareMethod, ByVal bAll As Boolean)
    Dim nPos As Integer
    Dim sTemp As String
    Dim nReplacements As Integer = 0
    Dim sProc As String = String.Empty

    Try

      nPos = InStr(1, sStr, sChar, nCompareMode)

      Do While nPos > 0 And nReplacements < 200
        sTemp = Left(sStr, nPos - 1)
        sTemp = sTemp & sReplace
        sTemp = sTemp & Mid(sStr, nPos + Len(sChar))
        sStr = sTemp
        If bAll Then
          nPos = InStr(1, sStr, sChar, nCompareMode)
          nReplacements = nReplacements + 1
        Else
          nPos = InStr(nPos + Len(sReplace), sStr, sChar, nCompareMode)
        End If
      Loop

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub

  ''' <summary>
  ''' Cuts the string at its first Chr(0), then trims spaces; for example, "abc  " followed by nulls
  ''' becomes "abc".
  ''' </summary>
  Public Sub FixZStr(ByRef sz As String)
    Dim nPos As Integer
    Dim sProc As String = String.Empty

    Try

      nPos = InStr(sz, Chr(0))
      If nPos > 0 Then sz = Left(sz, nPos - 1)
      sz = Trim(sz)

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Sub

  ''' <summary>
  ''' Returns the common application-data folder with a fixed subfolder appended, creating that
  ''' folder when it is missing. It returns "" when the system reports no such folder, and Nothing
  ''' if an exception is caught.
  ''' </summary>
  Public Function GetDirectoryCommonApplicationData() As String
    Dim sSystemFilesDir As String = ""
    Dim sProc As String = String.Empty

    Try

      sSystemFilesDir = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

      If sSystemFilesDir.Length = 0 Then

        GetDirectoryCommonApplicationData = ""
        Exit Function
      End If

      sSystemFilesDir = sSystemFilesDir & "\Contoso Software"

      If Not System.IO.Directory.Exists(sSystemFilesDir) Then

        System.IO.Directory.CreateDirectory(sSystemFilesDir)
      End If

      GetDirectoryCommonApplicationData = sSystemFilesDir

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProc, False)
    End Try
  End Function
End Module
