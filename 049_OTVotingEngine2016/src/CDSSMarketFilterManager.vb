' Keeps the market filters as one shared, name-keyed set that is backed by a folder of ".mf.txt"
' files and a settings file, and compiles their scripts as one project. Load must run first: it
' fixes the folder path that every file name is built from, reads each filter file into the
' dictionary, and then calls Compile. The other methods change the dictionary and the files
' together. Save writes the whole folder back after taking a backup copy. Each public member logs
' its own exceptions instead of passing them to the caller.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTLanguage2016
Imports OTVBA2016

''' <summary>
''' Its constructor is private, so the only instance is the shared one held by moInstance and
''' reached through Instance.
''' </summary>
Public Class CDSSMarketFilterManager

    Implements System.IDisposable

    ''' <summary>
    ''' Written to the settings file by SaveSettings; LoadSettings reads the stored number into
    ''' mnMFFileVersion.
    ''' </summary>
    Private Const CURRENT_DSS_MF_FILE_VERSION As Integer = 1

    Private Const GENERIC_FILE_EXTENSION = ".txt"
    ''' <summary>
    ''' Longer than GENERIC_FILE_EXTENSION, so a search on "*.mf.txt" finds filter files and the
    ''' settings file but not other ".txt" files.
    ''' </summary>
    Private Const MARKET_FILTER_FILE_EXTENSION = ".mf.txt"

    ''' <summary>
    ''' Created when the class is first used, so all callers share one dictionary and one folder
    ''' path.
    ''' </summary>
    Private Shared moInstance As CDSSMarketFilterManager = New CDSSMarketFilterManager

    Private msPath As String
    Private mnMFFileVersion As Integer

    ''' <summary>
    ''' Keyed by each filter's Name, so a name can occur only once; Load replaces this object with a
    ''' new dictionary.
    ''' </summary>
    Private mcolMarketFilters As New Dictionary(Of String, CDSSMarketFilter)

    ''' <summary>
    ''' Set only after a Load that reaches its end, so a Load that fails part way can be called
    ''' again.
    ''' </summary>
    Private mbLoaded As Boolean

    ''' <summary>
    ''' Private, so no other code can make a second manager with its own dictionary.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Disposes every filter in the dictionary but leaves the dictionary filled.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        Dim vErrorInfo As String = ""

        Dim oMarketFilter As CDSSMarketFilter

        Try

            For Each oMarketFilter In mcolMarketFilters.Values
                oMarketFilter.Dispose()
            Next oMarketFilter


        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the one shared manager; Load must still be called on it before file names or Save
    ''' can work.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As CDSSMarketFilterManager
        Get
            Dim vErrorInfo As String = ""

            Try

                Return moInstance

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Returns a new list on each call, so callers can iterate it while filters are added or
    ''' removed.
    ''' </summary>
    Public ReadOnly Property MarketFilters() As List(Of CDSSMarketFilter)
        Get
            Dim vErrorInfo As String = ""

            Try

                Return mcolMarketFilters.Values.ToList()

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Joins the folder path from Load, a backslash and the name plus ".mf.txt"; before Load,
    ''' msPath is Nothing and only the backslash starts the result.
    ''' </summary>
    Public Function GetMarketFilterFileName(ByVal sMarketFilterName As String) As String
        Dim vErrorInfo As String = ""

        Try

            Return msPath & "\" & sMarketFilterName & MARKET_FILTER_FILE_EXTENSION

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Static, so it works before Load; it prefixes an underscore to the name and passes the result
    ''' through CIDE.ScriptNameFix.
    ''' </summary>
    Public Shared Function GetMarketFilterFunctionName(ByVal sMarketFilterName As String) As String
        Dim vErrorInfo As String = ""

        Try

            Return CIDE.ScriptNameFix("_" & sMarketFilterName)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Overwrites by name: a filter whose name is already present replaces the old entry. Only the
    ''' dictionary changes; the file is written later by Save.
    ''' </summary>
    Public Function AddMarketFilter(ByVal oMarketFilter As CDSSMarketFilter) As Boolean
        Dim vErrorInfo As String = ""

        Try

            ' Removing first makes the later Add act as an overwrite instead of throwing on a
            ' duplicate key.
            If mcolMarketFilters.ContainsKey(oMarketFilter.Name) Then
                mcolMarketFilters.Remove(oMarketFilter.Name)
            End If

            mcolMarketFilters.Add(oMarketFilter.Name, oMarketFilter)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Removes both the dictionary entry and the filter's file right away, without waiting for
    ''' Save.
    ''' </summary>
    Public Sub RemoveMarketFilter(ByVal sRankName As String)
        Dim vErrorInfo As String = ""

        Try

            Dim sFilename As String

            sFilename = GetMarketFilterFileName(sRankName)

            If mcolMarketFilters.ContainsKey(sRankName) Then
                mcolMarketFilters.Remove(sRankName)
            End If

            If System.IO.File.Exists(sFilename) Then
                IO.File.Delete(sFilename)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing when no filter has the old name; otherwise the same object moves to the new
    ''' name in both the dictionary and the folder.
    ''' </summary>
    Public Sub RenameMarketFilter(ByVal sOldName As String, ByVal sNewName As String)
        Dim vErrorInfo As String = ""

        Try

            Dim oMarketFilter As CDSSMarketFilter

            If Not TryGetMarketFilter(sOldName, oMarketFilter) Then
                Exit Sub
            End If

            ' Runs before Rename, while the filter is still keyed and named by the old name, so
            ' the old file is deleted and no stale entry remains.
            RemoveMarketFilter(sOldName)

            oMarketFilter.Rename(sNewName)

            ' Writes the file at once under the new name, because RemoveMarketFilter has already
            ' deleted the old file.
            oMarketFilter.Save(GetMarketFilterFileName(sNewName))

            ' The key comes from the filter's new Name, so a filter already stored under that name
            ' is replaced.
            AddMarketFilter(oMarketFilter)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Copies a filter under a new name. The source filter is written to the new file and read back
    ''' into a separate object, so the two can later be edited on their own.
    ''' </summary>
    Public Sub MarketBalanceSaveAs(ByVal sOldName As String, ByVal sNewName As String)
        Dim vErrorInfo As String = ""

        Try

            Dim oMarketFilter As CDSSMarketFilter
            Dim sFileName As String

            If Not TryGetMarketFilter(sOldName, oMarketFilter) Then
                Exit Sub
            End If

            sFileName = GetMarketFilterFileName(sNewName)

            oMarketFilter.Save(sFileName)

            ' A new object is needed; using the source object again would only put the same
            ' instance under two keys.
            oMarketFilter = New CDSSMarketFilter(sNewName)

            oMarketFilter.Load(sFileName)

            ' Replaces any existing filter with the new name; the source filter stays under its
            ' old key.
            AddMarketFilter(oMarketFilter)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Sub

    Public Function ContainsMarketFilter(ByVal sRankName As String) As Boolean
        Dim vErrorInfo As String = ""

        Try

            Return mcolMarketFilters.ContainsKey(sRankName)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Returns False and sets oMarketFilter to Nothing when the name is not present.
    ''' </summary>
    Public Function TryGetMarketFilter(ByVal sRankName As String, ByRef oMarketFilter As CDSSMarketFilter) As Boolean
        Dim vErrorInfo As String = ""

        Try

            Return mcolMarketFilters.TryGetValue(sRankName, oMarketFilter)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Runs only once per process. It normalises the path, prepares the folder, reads the settings
    ''' file and each filter file, then compiles all filters.
    ''' </summary>
    Public Sub Load(ByVal sPath As String)
        Dim vErrorInfo As String = ""

        Try

            If mbLoaded Then Return

            msPath = sPath
            ' The trailing backslash lets file names here and in Save be built by simple joining,
            ' for example "C:\MF" becomes "C:\MF\".
            If Not msPath.EndsWith("\") Then msPath &= "\"

            ' A new folder can hold no filter files or settings file, so the replacement step and
            ' reading the settings are skipped.
            If Not IO.Directory.Exists(msPath) Then
                IO.Directory.CreateDirectory(msPath)
            Else
                ' Runs before any file is read, so files replaced in the folder are the ones
                ' loaded below.
                ReplacedMarketFilterFiles()

                Dim sSettingsFile As String = msPath & "Settings" & MARKET_FILTER_FILE_EXTENSION

                If System.IO.File.Exists(sSettingsFile) Then
                    LoadSettings(sSettingsFile)
                End If
            End If
            Dim saMarketFilterFiles As String()
            saMarketFilterFiles = IO.Directory.GetFiles(msPath, "*" & MARKET_FILTER_FILE_EXTENSION, IO.SearchOption.TopDirectoryOnly)

            ' The dictionary is sized to the file count; the settings file makes that one more
            ' than the number of filters.
            mcolMarketFilters = New Dictionary(Of String, CDSSMarketFilter)(saMarketFilterFiles.Length)

            Dim oMarketFilter As CDSSMarketFilter
            For Each sMarketFilterFile As String In saMarketFilterFiles
                ' The settings file has the same extension but is not a filter, so it is skipped.
                ' The name check ignores case.
                If String.Compare(IO.Path.GetFileName(sMarketFilterFile), "Settings" & MARKET_FILTER_FILE_EXTENSION, True) = 0 Then Continue For
                oMarketFilter = New CDSSMarketFilter()
                oMarketFilter.Load(sMarketFilterFile)
                ' The key is the Name read from the file, not the file name.
                mcolMarketFilters.Add(oMarketFilter.Name, oMarketFilter)
            Next sMarketFilterFile

            ' Runs before mbLoaded is set, so the loaded filters can be used at once. A compile
            ' error shows a message but does not stop the load from finishing.
            Compile()

            mbLoaded = True

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes every filter's script again and compiles them as one project. Returns False on a
    ''' compile error or an exception, and True only after the delegates are updated.
    ''' </summary>
    Public Function Compile() As Boolean
        Dim vErrorInfo As String = ""

        Try

            Dim OIDE As CIDE
            Dim dLastModifed As Date
            Dim sErrorMessage As String

            ' Clears the project's old scripts, so a filter that was removed leaves no script to
            ' compile.
            CIDE.DeleteProjectScripts(enuVBACompileProject.enuCompileDSSMarketFilters, "")

            For Each oMarketFilter As CDSSMarketFilter In mcolMarketFilters.Values
                oMarketFilter.SaveScript()
                ' Starts at the default date, so the result is the latest LastModified of all
                ' filters; for example, filters changed on day 3 and day 7 pass day 7 to Compile.
                If oMarketFilter.LastModified > dLastModifed Then dLastModifed = oMarketFilter.LastModified
                ' Runs after SaveScript, once the script is on disk and ready for the project
                ' compile.
                oMarketFilter.DisposeVBA()
            Next

            OIDE = CIDE.GetInstance()

            ' On failure the compiler's error text is shown to the user and the old delegates are
            ' left as they were.
            If Not OIDE.Compile(enuVBACompileProject.enuCompileDSSMarketFilters, "", False, False, False, False, dLastModifed, sErrorMessage) Then
                MsgBox("Compile error: " & vbCrLf & sErrorMessage, MsgBoxStyle.Exclamation, "Market Filters Compile Errors")

                Return False
            End If

            goIDE.UpdateDelegates(enuVBACompileProject.enuCompileDSSMarketFilters)

            Return True

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Backs up the folder, deletes the filter files it will rewrite, then writes each filter that
    ''' is not read-only. A failed backup is logged and the save goes on.
    ''' </summary>
    Public Sub Save()
        Dim vErrorInfo As String = ""

        Try

            ' msPath ends with a backslash, so the backup is a subfolder, for example
            ' "C:\MF\_Backup_".
            Dim sBackupPath As String = msPath & "_Backup_"

            If System.IO.Directory.Exists(sBackupPath) Then
                Try
                    ' The old backup is removed first so no files from an earlier save stay in it.
                    System.IO.Directory.Delete(sBackupPath, True)
                Catch ex As Exception
                    Log("Couldn't delete the backup dir {0} - {1}.", sBackupPath, ex.Message)
                End Try
            End If

            Try
                CopyDirectory(msPath, True, sBackupPath, False, False, enuOverwriteMode.enuOverwriteAlways)
            Catch ex As Exception
                Log("Couldn't copy the files to the backup dir {0}->{1} - {2}.", msPath, sBackupPath, ex.Message)
            End Try


            ' The filter files Save rewrites are deleted first, so filters removed from the
            ' dictionary leave no file behind; read-only filters keep their files.
            DeleteAllMarketFilterFiles()


            For Each oMarketFilter As CDSSMarketFilter In mcolMarketFilters.Values
                If Not oMarketFilter.IsReadOnly Then
                    oMarketFilter.Save(msPath & oMarketFilter.Name & MARKET_FILTER_FILE_EXTENSION)
                End If
            Next

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), vErrorInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & vErrorInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes each ".mf.txt" file except the settings file and the files of read-only filters.
    ''' Files of filters no longer in the dictionary are removed as well.
    ''' </summary>
    Private Sub DeleteAllMarketFilterFiles()
        Dim oMarketFilter As CDSSMarketFilter
        ' The settings file and the read-only filters' files, which Save does not rewrite, stay.
        For Each sFile As String In IO.Directory.GetFiles(msPath, "*" & MARKET_FILTER_FILE_EXTENSION)
            Dim sName As String = IO.Path.GetFileName(sFile)
            ' Removes the extension, for example "Trend.mf.txt" (12 characters) minus 7 gives
            ' "Trend", to match the dictionary key.
            sName = sName.Substring(0, sName.Length - MARKET_FILTER_FILE_EXTENSION.Length)
            ' A file is kept only if its name is "Settings" (ignoring case) or it belongs to a
            ' filter that is present and read-only.
            If String.Compare(sName, "Settings", True) <> 0 AndAlso Not (mcolMarketFilters.TryGetValue(sName, oMarketFilter) AndAlso oMarketFilter.IsReadOnly) Then
                IO.File.Delete(sFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hands the folder, the extension, a data file in the application folder, a key name and the
    ''' translated dialog texts to CUtility.ReplaceFiles.
    ''' </summary>
    Private Sub ReplacedMarketFilterFiles()
        Dim oUtility As New OTUtility2016.CUtility
        oUtility.ReplaceFiles(msPath, "ReplacedMarketFilterFiles", MARKET_FILTER_FILE_EXTENSION, AppPath() & "\\OT.otd", "INI", "MarketFilterVersion", TL("Nirvana has made some important improvements to the installed Market Filter Files:"), TL("Replaced Market Filter Files"), False)
    End Sub

    ''' <summary>
    ''' Reads the stored file version from the root Settings element; an empty document leaves
    ''' mnMFFileVersion unchanged.
    ''' </summary>
    Private Sub LoadSettings(ByVal sFile As String)
        Dim xmlDoc As New System.Xml.XmlDocument

        xmlDoc.Load(sFile)
        If xmlDoc.InnerXml.Length = 0 Then Exit Sub

        Dim xmlSettings As System.Xml.XmlNode

        xmlSettings = xmlDoc.SelectSingleNode("/Settings")

        Dim sTmp As String

        ' A missing attribute means version 0. A value that is not a number makes CInt throw, and
        ' Load then logs the error.
        sTmp = GetXMLValue(xmlSettings, "@MarketFilterFileVersion")
        If sTmp = "" Then
            mnMFFileVersion = 0
        Else
            mnMFFileVersion = CInt(sTmp)
        End If

        Dim xmlDefaults As System.Xml.XmlNode
        xmlDefaults = xmlDoc.SelectSingleNode("/Settings/Defaults")
    End Sub

    ''' <summary>
    ''' Writes the settings to a temporary file first, then puts it in place of the target, so the
    ''' target file is never left half written.
    ''' </summary>
    Private Sub SaveSettings(ByVal sFile As String)
        ' The suffix is added straight on, for example "Settings.mf.txt" becomes
        ' "Settings.mf.txttmp".
        Dim sTempFileName As String = sFile & "tmp"
        Dim ow As System.Xml.XmlTextWriter = Nothing

        If IO.File.Exists(sTempFileName) Then
            IO.File.Delete(sTempFileName)
        End If

        ow = New System.Xml.XmlTextWriter(sTempFileName, System.Text.Encoding.UTF8)

        Try
            With ow
                .WriteStartDocument()
                XMLNewLine(ow, 0)

                .WriteStartElement("Settings")
                .WriteAttributeString("MarketFilterFileVersion", CURRENT_DSS_MF_FILE_VERSION.ToString())
                XMLNewLine(ow, 0)

                .WriteEndElement()
                .WriteEndDocument()
            End With

            If IO.File.Exists(sFile) Then
                IO.File.Delete(sFile)
            End If

            ' The writer must be closed before the rename, and ow is set to Nothing so Finally
            ' does not close it again.
            ow.Close()
            ow = Nothing

            Rename(sTempFileName, sFile)
        Catch ex As Exception
            LogError(ex, Err.Number, Err.Description, True)
        Finally
            ' Closes the writer only on the error path, where the earlier Close was not reached.
            If Not (ow Is Nothing) Then ow.Close()
        End Try

    End Sub

End Class
