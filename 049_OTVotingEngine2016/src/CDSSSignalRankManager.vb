' Keeps one shared, name-sorted collection of signal ranks that is loaded from the "*.sr.txt"
' files of a single folder and written back to it. Load fixes the folder and runs the file
' replacement step, reads the settings file, builds one CDSSSignalRank per rank file and then
' calls Compile, which saves each rank's scripts, compiles them as one VBA project and refreshes
' that project's delegates. Add, remove, rename and save-as edit the in-memory list, and remove,
' rename and save-as also write or delete files directly. Save backs the folder up, deletes the
' rank files it will rewrite and writes each rank that is not read-only. Each public member
' catches exceptions accepted by modOTError.FilterNativeException, logs them with the native
' details and clears Err instead of rethrowing.
Option Strict Off
Option Explicit On
Imports OTVBA2016
Imports DrasaDex
Imports OTUtility2016
Imports OTEditor2016
Imports OTGraphs2016
Imports OTNeuralNetworkSolver2016
Imports OTGeneticAlgorithmSolver2016
Imports OTIndicators2016
Imports OTSystems2016

''' <summary>
''' Single-instance class: the constructor is private, so callers reach the manager only through the
''' shared Instance property.
''' </summary>
Public Class CDSSSignalRankManager
    Implements IDisposable

    ''' <summary>
    ''' Written into the settings file by SaveSettings and read back by LoadSettings into
    ''' mnMFFileVersion.
    ''' </summary>
    Private Const CURRENT_DSS_SR_FILE_VERSION As Integer = 1
    Private Const GENERIC_FILE_EXTENSION As String = ".txt"
    ''' <summary>
    ''' Suffix of every rank file name. DeleteAllSignalRankFiles strips its 7 characters to get the
    ''' rank name back, so "Trend.sr.txt" gives "Trend".
    ''' </summary>
    Private Const SIGNAL_RANK_FILE_EXTENSION As String = ".sr.txt"

    '********************************************************************************
    'Instance
    Private Shared moInstance As CDSSSignalRankManager = New CDSSSignalRankManager
    ''' <summary>
    ''' Set only by Load and always ends with a backslash, which lets Save and
    ''' DeleteAllSignalRankFiles append a file name directly.
    ''' </summary>
    Private msPath As String
    ''' <summary>
    ''' File version read from the settings file, or 0 when the attribute is missing or empty.
    ''' </summary>
    Private mnMFFileVersion As Integer
    ''' <summary>
    ''' Keyed by rank name. Load replaces this list with a new one sized to the number of files it
    ''' finds.
    ''' </summary>
    Private mcolSignalRanks As SortedList(Of String, CDSSSignalRank) = New SortedList(Of String, CDSSSignalRank)
    ''' <summary>
    ''' Set only after a Load that ran to its end, so a Load that throws can be retried.
    ''' </summary>
    Private mbLoaded As Boolean

    Private Sub New()

    End Sub

    ''' <summary>
    ''' Disposes each rank but leaves them in the list, so later calls still see the disposed
    ''' objects.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim sEventDetails As String = ""

        Try

            Dim objSR As CDSSSignalRank
            For Each objSR In mcolSignalRanks.Values
                objSR.Dispose()
            Next objSR

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Sub

    Public Shared ReadOnly Property Instance() As CDSSSignalRankManager
        Get
            Dim sEventDetails As String = ""

            Try

                Instance = moInstance

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                    vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
                Err.Clear()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns a new list in name order on each call. Adding to or removing from it does not change
    ''' the manager, but the rank objects in it are the same ones the manager holds.
    ''' </summary>
    Public ReadOnly Property SignalRanks As List(Of CDSSSignalRank)
        Get
            Dim sEventDetails As String = ""

            Try

                SignalRanks = mcolSignalRanks.Values.ToList

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                    vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
                Err.Clear()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Replaces any entry that already has the same name, so adding a rank twice leaves one entry
    ''' and the latest object wins. The key is the rank's Name at the moment it is added.
    ''' </summary>
    Public Function AddSignalRank(ByVal oSignalRank As CDSSSignalRank) As Boolean
        Dim sEventDetails As String = ""

        Try

            If mcolSignalRanks.ContainsKey(oSignalRank.Name) Then
                mcolSignalRanks.Remove(oSignalRank.Name)
            End If
            mcolSignalRanks.Add(oSignalRank.Name, oSignalRank)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Drops the rank from memory and deletes its file. Either step may find nothing to remove, and
    ''' then it is skipped without error.
    ''' </summary>
    Public Sub RemoveSignalRank(ByVal sRankName As String)
        Dim sEventDetails As String = ""

        Try

            Dim sFilename As String = GetSignalRankFileName(sRankName)
            If mcolSignalRanks.ContainsKey(sRankName) Then
                mcolSignalRanks.Remove(sRankName)
            End If
            If System.IO.File.Exists(sFilename) Then
                System.IO.File.Delete(sFilename)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: RemoveSignalRank first deletes the old entry and its file, then the
    ''' object is renamed, saved under the new file name and added under the new key. If the old
    ''' name is not in the list, nothing happens. If the new name is already taken, AddSignalRank
    ''' replaces that entry.
    ''' </summary>
    Public Sub RenameSignalRank(ByVal sOldName As String, ByVal sNewName As String)
        Dim sEventDetails As String = ""

        Try

            Dim oSignalRank As CDSSSignalRank
            If Not TryGetSignalRank(sOldName, oSignalRank) Then
                Exit Sub
            End If

            RemoveSignalRank(sOldName)
            oSignalRank.Rename(sNewName)
            oSignalRank.Save(GetSignalRankFileName(sNewName))
            AddSignalRank(oSignalRank)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the existing rank to the new name's file and then loads a new object from that file.
    ''' The copy is therefore a separate object built from the saved file, and the original stays
    ''' listed under its old name.
    ''' </summary>
    Public Sub SignalRankSaveAs(ByVal sOldName As String, ByVal sNewName As String)
        Dim sEventDetails As String = ""

        Try

            Dim oSignalRank As CDSSSignalRank
            If Not TryGetSignalRank(sOldName, oSignalRank) Then
                Exit Sub
            End If

            Dim sNewFilename As String = GetSignalRankFileName(sNewName)
            oSignalRank.Save(sNewFilename)

            Dim oNewSignalRank As CDSSSignalRank
            oNewSignalRank = New CDSSSignalRank(sNewName)
            oNewSignalRank.Load(sNewFilename)
            AddSignalRank(oNewSignalRank)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Sub

    Public Function ContainsSignalRank(ByVal sRankName As String) As Boolean
        Dim sEventDetails As String = ""

        Try

            ContainsSignalRank = mcolSignalRanks.ContainsKey(sRankName)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Passes the lookup straight to SortedList.TryGetValue, so on a miss it returns False and sets
    ''' oSignalRank to Nothing.
    ''' </summary>
    Public Function TryGetSignalRank(ByVal sRankName As String, ByRef oSignalRank As CDSSSignalRank) As Boolean
        Dim sEventDetails As String = ""

        Try

            TryGetSignalRank = mcolSignalRanks.TryGetValue(sRankName, oSignalRank)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Joins msPath, a backslash, the name and ".sr.txt". The result depends on msPath, so Load has
    ''' to run first for it to point into the rank folder.
    ''' </summary>
    Public Function GetSignalRankFileName(ByVal sSignalRankName As String) As String
        Dim sEventDetails As String = ""

        Try

            GetSignalRankFileName = msPath + "\" + sSignalRankName + SIGNAL_RANK_FILE_EXTENSION

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Function

    Public Sub Load(ByVal sPath As String)
        Dim sEventDetails As String = ""

        Try

            'If the signal rank manager is already loaded, skip it.
            If mbLoaded Then Exit Sub

            msPath = sPath
            ' Adds the trailing backslash that later concatenations rely on. For example,
            ' "C:\Data\SR" becomes "C:\Data\SR\".
            If Not msPath.EndsWith("\") Then
                msPath += "\"
            End If

            ' A newly created folder has nothing to replace or read, so the scan below finds no
            ' files and the list starts empty.
            If Not System.IO.Directory.Exists(msPath) Then
                System.IO.Directory.CreateDirectory(msPath)
            Else
                ' Runs before the scan so that the ranks are read from the replaced files.
                ReplaceSignalRankFiles()

                ' The settings file shares the rank file suffix, which is why the loop below has
                ' to skip it by name.
                Dim sSettingsFile = msPath + "Settings.sr.txt"
                If System.IO.File.Exists(sSettingsFile) Then
                    LoadSettings(sSettingsFile)
                End If
            End If

            Dim asSignalRankFiles As String()
            Dim oSignalRank As CDSSSignalRank

            ' The backup that Save makes is the "_Backup_" subfolder of msPath, so limiting the
            ' scan to the top folder keeps backed-up copies out of the list.
            asSignalRankFiles = System.IO.Directory.GetFiles(msPath, "*.sr.txt", System.IO.SearchOption.TopDirectoryOnly)
            mcolSignalRanks = New SortedList(Of String, CDSSSignalRank)(asSignalRankFiles.Length)

            For Each sSignalRankFile In asSignalRankFiles
                ' The comparison ignores case, so "SETTINGS.SR.TXT" is skipped as well.
                If String.Compare(System.IO.Path.GetFileName(sSignalRankFile), "Settings" + SIGNAL_RANK_FILE_EXTENSION, True) = 0 Then Continue For

                oSignalRank = New CDSSSignalRank
                oSignalRank.Load(sSignalRankFile)
                ' Keys on the Name read from the file. SortedList.Add throws if two files give the
                ' same Name, which ends the loop and leaves mbLoaded False.
                mcolSignalRanks.Add(oSignalRank.Name, oSignalRank)
            Next

            ' Runs after every rank is in the list, because Compile walks the list to gather
            ' scripts.
            Compile()

            'Set the flag that the signal ranks configuration is loaded.
            mbLoaded = True

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Sub

    Public Function Compile() As Boolean
        Dim sEventDetails As String = ""
        Dim sCompileErrors As String
        Dim dtLastModifiedDate As Date

        Try
            ' Clears the project's scripts before each rank writes its own, so a rank that is no
            ' longer listed contributes nothing to the compile.
            OTVBA2016.CIDE.DeleteProjectScripts(Global.DrasaDex.enuVBACompileProject.enuCompileDSSSignalRanks, "")
            For Each oSignalRank As CDSSSignalRank In mcolSignalRanks.Values
                oSignalRank.SaveScripts()
                ' dtLastModifiedDate starts at Date.MinValue and ends as the newest LastModified
                ' of all ranks. With ranks changed at T1 and at a later T2, T2 is passed to the
                ' compiler.
                If oSignalRank.LastModified > dtLastModifiedDate Then
                    dtLastModifiedDate = oSignalRank.LastModified
                End If

                ' Each rank's VBA objects are released after its scripts are saved and before the
                ' project is rebuilt.
                oSignalRank.DisposeVBA()
            Next

            ' On failure the user sees the compiler's error text in a message box and the method
            ' returns False, so the delegates are left as they were.
            If Not OTVBA2016.CIDE.GetInstance.Compile(Global.DrasaDex.enuVBACompileProject.enuCompileDSSSignalRanks, "", False, False, False, False, dtLastModifiedDate, sCompileErrors) Then
                MsgBox("Compile error: " + vbNewLine + sCompileErrors, vbExclamation + vbOKOnly, "Signal Ranks Compile Errors")
                Return False
            End If

            ' Reached only after a successful compile, so delegates are refreshed only from a
            ' compiled project.
            OTVBA2016.modGlobals.goIDE.UpdateDelegates(DrasaDex.enuVBACompileProject.enuCompileDSSSignalRanks)
            Return True

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Function

    Public Sub Save()

        Dim sEventDetails As String = ""

        Try
            ' The backup folder is emptied first so that it holds only the copy taken now. A
            ' failed delete or copy is only logged, and the save still goes ahead.
            Dim sBackupDir As String = msPath + "_Backup_"
            If System.IO.Directory.Exists(sBackupDir) Then
                Try
                    System.IO.Directory.Delete(sBackupDir, True)
                Catch ex As Exception
                    modOTError.Log("Couldn't delete the backup dir {0} - {1}.", sBackupDir, ex.Message)
                End Try
            End If
            Try
                OTUtility2016.modFileUtils.CopyDirectory(msPath, True, sBackupDir, False, False, OTUtility2016.modFileUtils.enuOverwriteMode.eOverwriteAlways)
            Catch ex As Exception
                modOTError.Log("Couldn't copy the files to the backup dir {0}->{1} - {2}.", msPath, sBackupDir, ex.Message)
            End Try
            ' The rank files Save rewrites are removed first, so a rank that was renamed or removed
            ' in memory leaves no stale file behind.
            DeleteAllSignalRankFiles()

            For Each oSignalRank As CDSSSignalRank In mcolSignalRanks.Values
                ' Read-only ranks are not written. Their files were left in place by
                ' DeleteAllSignalRankFiles, so they stay on disk unchanged.
                If Not oSignalRank.IsReadOnly Then
                    oSignalRank.Save(msPath + oSignalRank.Name + SIGNAL_RANK_FILE_EXTENSION)
                End If
            Next

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sEventDetails)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine +
                                vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sEventDetails, False)
            Err.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' Works from file names: "Trend.sr.txt" gives "Trend". It deletes the file unless that name is
    ''' "Settings" (any case) or belongs to a listed rank that is read-only. Files whose names match
    ''' no listed rank are deleted too.
    ''' </summary>
    Private Sub DeleteAllSignalRankFiles()
        Dim oSignalRank As CDSSSignalRank
        ' The settings file and the read-only ranks' files, which Save does not rewrite, stay.
        For Each sFile As String In System.IO.Directory.GetFiles(msPath, "*.sr.txt")
            Dim sName As String = System.IO.Path.GetFileName(sFile)
            sName = sName.Substring(0, sName.Length - SIGNAL_RANK_FILE_EXTENSION.Length)
            If String.Compare(sName, "Settings", True) <> 0 AndAlso Not (mcolSignalRanks.TryGetValue(sName, oSignalRank) AndAlso oSignalRank.IsReadOnly) Then
                System.IO.File.Delete(sFile)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hands the folder, the rank file suffix, the INI section and key in the application's OT.otd
    ''' file and localised message texts to CUtility.ReplaceFiles, which carries out the
    ''' replacement.
    ''' </summary>
    Private Sub ReplaceSignalRankFiles()
        Dim oUtility As CUtility
        oUtility = New CUtility

        oUtility.ReplaceFiles(msPath, "ReplacedSignalRankFiles",
                  SIGNAL_RANK_FILE_EXTENSION,
                  modAppUtils.AppPath + "\\OT.otd", "INI", "SignalRankVersion",
                  modLocalize.TL("Nirvana has made some important improvements to the installed Signal Rank Files:"),
                  modLocalize.TL("Replaced Signal Rank Files"), False)
    End Sub

    ''' <summary>
    ''' Has no error handler of its own, so a failure here reaches Load's handler before any rank is
    ''' read.
    ''' </summary>
    Private Sub LoadSettings(ByVal sFile As String)
        Dim oSettings As New Xml.XmlDocument

        ' With no resolver, the document loads without fetching any external resources it refers
        ' to.
        oSettings.XmlResolver = Nothing
        oSettings.Load(sFile)
        ' An empty document returns early and leaves mnMFFileVersion at its previous value.
        If oSettings.InnerXml.Length = 0 Then
            Exit Sub
        End If

        Dim oNode As Xml.XmlNode
        Dim oSettingsNode As Xml.XmlNode
        Dim sValue As String

        oSettingsNode = oSettings.SelectSingleNode("/Settings")

        sValue = modXmlUtils.GetXMLValue(oSettingsNode, "@SignalRankFileVersion")
        If sValue = "" Then
            mnMFFileVersion = 0
        Else
            ' Under Option Strict Off the text is converted to Integer implicitly. "1" gives 1,
            ' and text that is not numeric throws.
            mnMFFileVersion = sValue
        End If

        oNode = oSettings.SelectSingleNode("/Settings/Defaults")

    End Sub

    ''' <summary>
    ''' Writes to sFile plus "tmp" first, then deletes the target, closes the writer and renames the
    ''' temp file into place. The target is therefore replaced only after the whole document has
    ''' been written.
    ''' </summary>
    Private Sub SaveSettings(ByVal sFile As String)
        Dim sTempFile As String = sFile + "tmp"
        If System.IO.File.Exists(sTempFile) Then
            System.IO.File.Delete(sTempFile)
        End If
        Dim objXMLWriter As Xml.XmlTextWriter = New Xml.XmlTextWriter(sTempFile, System.Text.Encoding.UTF8)
        Try
            With objXMLWriter
                .WriteStartDocument()
                XMLNewLine(objXMLWriter, 0)
                .WriteStartElement("Settings")
                ' Records CURRENT_DSS_SR_FILE_VERSION, currently 1, which LoadSettings reads back.
                .WriteAttributeString("SignalRankFileVersion", CURRENT_DSS_SR_FILE_VERSION.ToString)
                XMLNewLine(objXMLWriter, 0)
                .WriteEndElement()
                .WriteEndDocument()
            End With


            If System.IO.File.Exists(sFile) Then
                System.IO.File.Delete(sFile)
            End If

            ' The writer must be closed before the rename, or the temp file would still be open.
            ' It is set to Nothing so that the Finally block does not close it a second time.
            objXMLWriter.Close()
            objXMLWriter = Nothing

            Rename(sTempFile, sFile)

        Catch ex As Exception

            modOTError.LogError(ex, Err.Number, Err.Description, True)

        Finally
            ' Closes the writer only when an exception was raised before the normal close above.
            If objXMLWriter IsNot Nothing Then
                objXMLWriter.Close()
            End If
        End Try
    End Sub
End Class
