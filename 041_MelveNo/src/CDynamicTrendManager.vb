' Keeps a name-sorted set of dynamic trend definitions, stored one file per trend in a single
' folder next to an XML settings file that names the default trend. Load fills the set from that
' folder. Save, and the incremental Save overload, copy the folder into a backup subfolder and
' then write the set back. Compile compiles every trend and then refreshes the script delegates.
' Edit opens the editor on a fresh copy read from the global manager's folder, writes only what
' changed, and then reloads and recompiles the global manager. At draw time, ExtractDrawInfo
' parses a delimited cell string, matches it to the active timeframe through the timeframe codes,
' and has the named trend turn its numbers into colors.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTVBA2016

Public Class CDynamicTrendManager
    Implements DrasaDex.IDynamicTrendManager
    Implements IDisposable
    Implements IComparable


    Private Const CURRENT_DTREND_FILE_VERSION As Integer = 1

    Const DT_FILE_EXTENSION As String = ".txt"
    ''' <summary>
    ''' Suffix of every per-trend file. Load, Save, Delete and DeleteAllTrendFiles use it both as a
    ''' search pattern and to build file names, so changing it hides existing files from all four.
    ''' </summary>
    Const DT_TREND_FILE_EXTENSION As String = ".pv.txt"

    ''' <summary>
    ''' Folder of the trend files. Load always stores it with a trailing backslash, so the rest of
    ''' the class joins file names onto it directly.
    ''' </summary>
    Private msPath As String
    ''' <summary>
    ''' Name of the default trend. It is read from and written to the settings file. Remove and
    ''' Rename keep it in step with the key set.
    ''' </summary>
    Private msDefaultTrend As String

    ''' <summary>
    ''' Trends keyed by their Name and kept in key order. Load creates this list, so it is Nothing
    ''' until Load has run.
    ''' </summary>
    Private mcolDynamicTrends As SortedList(Of String, DrasaDex.IDynamicTrend)

#Region " IDisposable Implementation "
    ''' <summary>
    ''' Disposes each trend and then empties the list. Edit calls this on the global manager just
    ''' before reloading it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose, DrasaDex.IDynamicTrendManager.Dispose
        Dim sNativeEx As String = String.Empty

        Dim oTrend As CDynamicTrend

        Try
            ' Each item is cast to CDynamicTrend, because the list holds the interface type.
            For Each oTrend In Trends
                Call oTrend.Dispose()
            Next
            Call mcolDynamicTrends.Clear()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub
#End Region

#Region " IComparable Implementation "
    ''' <summary>
    ''' Equality check used by Edit to detect whether anything changed. It compares the default name
    ''' first, then the trend count, then each trend matched by name in sorted order. It returns -1
    ''' for a non-manager argument, or when a name is missing from the other manager.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim sNativeEx As String = String.Empty

        Dim oOther As CDynamicTrendManager
        Dim oTrend As DrasaDex.IDynamicTrend
        Dim oMyTrend As CDynamicTrend
        Dim nResult As Integer

        Try
            If Not TypeOf obj Is CDynamicTrendManager Then
                Return -1
            End If

            oOther = CType(obj, CDynamicTrendManager)

            ' String.Compare is culture-sensitive and case-sensitive.
            nResult = String.Compare(msDefaultTrend, oOther.DefaultTrend)
            If nResult <> 0 Then Return nResult

            ' Comparing counts first means that, once the loop finds every name of this manager in
            ' the other, the two name sets are the same.
            nResult = Trends.Count.CompareTo(oOther.Trends.Count)
            If nResult <> 0 Then Return nResult

            For Each oMyTrend In Trends
                If Not oOther.TryGetTrend(oMyTrend.Name, oTrend) Then
                    Return -1
                End If
                nResult = oMyTrend.CompareTo(oTrend)
                If nResult <> 0 Then Return nResult
            Next

            Return 0

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Function
#End Region

#Region " Properties "
    ''' <summary>
    ''' Folder set by Load, with a trailing backslash. Edit reads it from a disposed copy, because
    ''' Dispose leaves msPath alone.
    ''' </summary>
    Public ReadOnly Property Path() As String
        Get
            Dim sNativeEx As String = String.Empty

            Try
                Path = msPath

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
                Call LogError(ex, Err.Number, Err.Description,
                          ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
            End Try
        End Get
    End Property

    Public Property DefaultTrend As String Implements DrasaDex.IDynamicTrendManager.DefaultTrend
        Get
            Dim sNativeEx As String = String.Empty

            Try
                DefaultTrend = msDefaultTrend

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
                Call LogError(ex, Err.Number, Err.Description,
                          ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
            End Try
        End Get
        Set(Value As String)
            msDefaultTrend = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the SortedList's Values collection. This is a live, read-only view in name order, so
    ''' it reflects later Add and Remove calls.
    ''' </summary>
    Public ReadOnly Property Trends() As IList(Of DrasaDex.IDynamicTrend) Implements DrasaDex.IDynamicTrendManager.Trends
        Get
            Dim sNativeEx As String = String.Empty

            Try
                Trends = mcolDynamicTrends.Values

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
                Call LogError(ex, Err.Number, Err.Description,
                          ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Indexer lookup. A missing name raises KeyNotFoundException inside the guarded block;
    ''' TryGetTrend is the non-throwing form.
    ''' </summary>
    Public ReadOnly Property Trend(sName As String) As DrasaDex.IDynamicTrend Implements DrasaDex.IDynamicTrendManager.Trend
        Get
            Dim sNativeEx As String = String.Empty

            Try
                Trend = CType(mcolDynamicTrends.Item(sName), CDynamicTrend)

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
                Call LogError(ex, Err.Number, Err.Description,
                          ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
            End Try
        End Get
    End Property
#End Region

#Region " Collection Methods  "
    Public Function TryGetTrend(sName As String, ByRef oTrend As DrasaDex.IDynamicTrend) As Boolean Implements DrasaDex.IDynamicTrendManager.TryGetTrend
        Dim sNativeEx As String = String.Empty

        Try
            ' The key comparison uses the list's default string comparer, so names must match case
            ' exactly.
            TryGetTrend = mcolDynamicTrends.TryGetValue(sName, oTrend)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Function

    ''' <summary>
    ''' Replaces only an entry whose name already exists; a trend with an unknown name is ignored,
    ''' not added.
    ''' </summary>
    Public Sub SetTrend(oTrend As DrasaDex.IDynamicTrend) Implements DrasaDex.IDynamicTrendManager.SetTrend
        Dim sNativeEx As String = String.Empty

        Try
            If mcolDynamicTrends.ContainsKey(oTrend.Name) Then
                mcolDynamicTrends.Item(oTrend.Name) = oTrend
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub

    Public Sub Add(oTrend As DrasaDex.IDynamicTrend) Implements DrasaDex.IDynamicTrendManager.Add
        Dim sNativeEx As String = String.Empty

        Try
            ' SortedList.Add throws when the name is already a key, so callers must check Contains
            ' first or clear the old name.
            Call mcolDynamicTrends.Add(oTrend.Name, oTrend)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removing an absent name is a no-op in SortedList. The default is still cleared when the name
    ''' equals it ignoring case.
    ''' </summary>
    Public Sub Remove(sName As String) Implements DrasaDex.IDynamicTrendManager.Remove
        Dim sNativeEx As String = String.Empty

        Try
            Call mcolDynamicTrends.Remove(sName)
            If String.Compare(sName, msDefaultTrend, True) = 0 Then
                msDefaultTrend = ""
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only the trend's file on disk, e.g. name "A" gives msPath &amp; "A.pv.txt". The
    ''' in-memory entry is left in place; the incremental Save calls this for trends that are gone
    ''' from the list.
    ''' </summary>
    Public Sub Delete(sName As String) Implements DrasaDex.IDynamicTrendManager.Delete
        Dim sNativeEx As String = String.Empty

        Try
            Dim sFile As String

            sFile = msPath & sName & DT_TREND_FILE_EXTENSION
            If System.IO.File.Exists(sFile) Then
                Kill(sFile)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub

    Public Sub Rename(sOldName As String, sNewName As String) Implements DrasaDex.IDynamicTrendManager.Rename
        Dim sNativeEx As String = String.Empty

        Dim oTrend As DrasaDex.IDynamicTrend

        Try
            ' An unknown old name leaves the list and the default unchanged.
            If Not TryGetTrend(sOldName, oTrend) Then Exit Sub

            ' Remove blanks the default when it matches the name being removed, so whether the
            ' old name was the default is noted before Remove runs and the default is set to the
            ' new name afterwards. This keeps the default attached to the renamed trend.
            Dim bWasDefault As Boolean = (String.Compare(sOldName, msDefaultTrend, True) = 0)

            Call Remove(sOldName)
            If bWasDefault Then msDefaultTrend = sNewName

            CType(oTrend, CDynamicTrend).Rename(sNewName)

            ' Add keys the trend by oTrend.Name, so this relies on the trend's own Rename having
            ' changed that name to sNewName.
            Call Add(oTrend)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub

    Public Function Contains(sName As String) As Boolean Implements DrasaDex.IDynamicTrendManager.Contains
        Dim sNativeEx As String = String.Empty

        Try
            Contains = mcolDynamicTrends.ContainsKey(sName)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Works on a throwaway manager loaded from the global manager's folder, so cancelling the
    ''' dialog leaves the global set untouched. The form receives both the copy and the global
    ''' manager.
    ''' </summary>
    Public Function Edit() As Boolean Implements DrasaDex.IDynamicTrendManager.Edit
        Dim sNativeEx As String = String.Empty

        Try
            Dim oForm As New frmDynamicTrend
            Dim oTrendManager As New CDynamicTrendManager

            Call oTrendManager.Load(CType(goDynamicTrendManager, CDynamicTrendManager).Path)
            Call oForm.Initialize(oTrendManager, CType(goDynamicTrendManager, CDynamicTrendManager))

            Dim nDialogResult As DialogResult = oForm.ShowDialog()
            ' The dialog result is captured before the form is disposed, so the copy can still be
            ' judged afterwards.
            Call oForm.Dispose()
            If nDialogResult <> DialogResult.OK Then
                Call oTrendManager.Dispose()
                Return False
            End If

            ' Unchanged data returns False without writing anything, so disk files and compiled
            ' code stay as they were.
            If oTrendManager.CompareTo(goDynamicTrendManager) = 0 Then
                Call oTrendManager.Dispose()
                Return False
            End If

            ' Incremental save against the global manager: it deletes the files of removed trends
            ' and writes only new or changed ones.
            Call oTrendManager.Save(CType(goDynamicTrendManager, CDynamicTrendManager))
            Call oTrendManager.Dispose()

            ' The global manager is disposed and then reloaded from disk rather than patched. Its
            ' in-memory set therefore matches exactly what Save wrote, and Compile then rebuilds
            ' from that.
            Call goDynamicTrendManager.Dispose()
            Call goDynamicTrendManager.Load(oTrendManager.Path)
            Call goDynamicTrendManager.Compile()

            Return True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Function


    ''' <summary>
    ''' Builds a fresh list from disk, so calling it again replaces the previous set rather than
    ''' merging into it.
    ''' </summary>
    Public Sub Load(sPath As String) Implements DrasaDex.IDynamicTrendManager.Load
        Dim sNativeEx As String = String.Empty

        Try
            msPath = sPath
            ' Appends a trailing backslash, e.g. "C:\Data\Trends" becomes "C:\Data\Trends\", so
            ' later string joins form valid file paths.
            If Not msPath.EndsWith("\") Then msPath = msPath & "\"

            Dim asTrendFiles() As String
            Dim oTrend As CDynamicTrend
            Dim sSettingsFile As String

            ' A new folder gets no settings read, so msDefaultTrend keeps whatever value it
            ' already had.
            If Not IO.Directory.Exists(msPath) Then
                Call IO.Directory.CreateDirectory(msPath)
            Else
                ' Read-only flags are cleared in the folder and in its backup subfolder before any
                ' files are replaced, deleted or rewritten there.
                Call MakeDirectoryFilesReadWrite(msPath)
                Call MakeDirectoryFilesReadWrite(msPath & "_Backup_")
                ReplaceTrendFiles()

                sSettingsFile = msPath & "Settings.txt"
                If File.Exists(sSettingsFile) Then
                    Call LoadSettings(sSettingsFile)
                End If
            End If

            asTrendFiles = Directory.GetFiles(msPath, "*" & DT_TREND_FILE_EXTENSION, SearchOption.TopDirectoryOnly)
            ' Capacity is preset to the file count. Two files that load to the same trend name
            ' make the second Add throw.
            mcolDynamicTrends = New SortedList(Of String, DrasaDex.IDynamicTrend)(asTrendFiles.Length)
            For Each sTrendFile As String In asTrendFiles
                oTrend = New CDynamicTrend
                Call oTrend.Load(sTrendFile)
                Call mcolDynamicTrends.Add(oTrend.Name, oTrend)
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub

#Region " Save and Compile  "
    ''' <summary>
    ''' Compiles every trend and then asks the IDE singleton to refresh delegates for the
    ''' dynamic-trend project, so scripts use the newly compiled code.
    ''' </summary>
    Public Sub Compile() Implements DrasaDex.IDynamicTrendManager.Compile
        Dim sNativeEx As String = String.Empty

        Dim oTrend As CDynamicTrend

        Try
            For Each oTrend In mcolDynamicTrends.Values
                Call oTrend.Compile()
            Next
            Call OTVBA2016.CIDE.GetInstance.UpdateDelegates(enuVBACompileProject.enuCompileDynamicTrends)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub

    ''' <summary>
    ''' Full save. It rebuilds the backup folder, writes the settings, deletes every trend file and
    ''' rewrites the trends not flagged SetupReadOnly.
    ''' </summary>
    Public Sub Save() Implements DrasaDex.IDynamicTrendManager.Save
        Dim sNativeEx As String = String.Empty

        Dim oTrend As CDynamicTrend
        Dim sBackupPath As String

        Try
            sBackupPath = msPath & "_Backup_"
            ' Backup failures are only logged, so a locked backup folder does not stop the save
            ' itself.
            If Directory.Exists(sBackupPath) Then
                Try
                    Call Directory.Delete(sBackupPath, True)
                Catch ex As Exception
                    Log("Couldn't delete the backup dir {0} - {1}.", sBackupPath, ex.Message)
                End Try
            End If

            Try
                Call CopyDirectory(msPath, True, sBackupPath, False, False, enuOverwriteMode.Always)
            Catch ex As Exception
                Log("Couldn't copy the files to the backup dir {0}->{1} - {2}.", msPath, sBackupPath, ex.Message)
            End Try
            Call SaveSettings(msPath & "Settings.txt")
            ' All existing trend files are removed first, so a trend renamed or removed in memory
            ' leaves no stale file behind.
            Call DeleteAllTrendFiles()
            For Each oTrend In mcolDynamicTrends.Values()
                If Not oTrend.SetupReadOnly Then
                    Call oTrend.Save(msPath & oTrend.Name & DT_TREND_FILE_EXTENSION)
                End If
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub

    ''' <summary>
    ''' Incremental save against oPrevDynTrend, the set as last loaded. For example, if the previous
    ''' set held A and B, and this set holds B (edited) and C, the file for A is deleted and the
    ''' files for B and C are written.
    ''' </summary>
    Public Sub Save(oPrevDynTrend As CDynamicTrendManager)
        Dim sNativeEx As String = String.Empty

        Dim bSave As Boolean
        Dim oTrend As CDynamicTrend
        Dim sBackupPath As String

        Try
            sBackupPath = msPath & "_Backup_"
            If Directory.Exists(sBackupPath) Then
                Try
                    Call Directory.Delete(sBackupPath, True)
                Catch ex As Exception
                    Log("Couldn't delete the backup dir {0} - {1}.", sBackupPath, ex.Message)
                End Try
            End If

            Try
                Call CopyDirectory(msPath, True, sBackupPath, False, False, enuOverwriteMode.Always)
            Catch ex As Exception
                Log("Couldn't copy the files to the backup dir {0}->{1} - {2}.", msPath, sBackupPath, ex.Message)
            End Try
            Call SaveSettings(msPath & "Settings.txt")
            ' Names present before but absent now have their files deleted. The files of unchanged
            ' trends are never touched.
            For Each oTrend In oPrevDynTrend.Trends
                If Not Contains(oTrend.Name) Then
                    Call Delete(oTrend.Name)
                End If
            Next
            For Each oTrend In mcolDynamicTrends.Values
                If Not oPrevDynTrend.Contains(oTrend.Name) Then
                    bSave = True
                Else
                    ' A trend is written only when it is new or when CompareTo reports it differs
                    ' from the previous trend of the same name.
                    bSave = (oTrend.CompareTo(oPrevDynTrend.Trend(oTrend.Name)) <> 0)
                End If
                If bSave Then
                    Call oTrend.Save(msPath & oTrend.Name & DT_TREND_FILE_EXTENSION)
                End If
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Sub
#End Region

#Region " Editor Methods  "
    ''' <summary>
    ''' Checks run in order, and the first failure shows its message box and returns False. The
    ''' order is: an existing name, then characters not allowed in file names, then a .NET
    ''' identifier test, then a reserved-keyword test.
    ''' </summary>
    Public Function IsValidTrendName(sTrendName As String) As Boolean Implements DrasaDex.IDynamicTrendManager.IsValidTrendName
        Dim sNativeEx As String = String.Empty

        Try
            If Contains(sTrendName) Then
                MsgBox(TL("ProfitView %1 already exists.", sTrendName), MsgBoxStyle.Exclamation, TL("Existing ProfitView Name"))
                Return False
            End If

            If Not ValidFileName(sTrendName, "", vbNullString) Then
                MsgBox(TL("Invalid ProfitView name.%1ProfitView names cannot contain the following characters: \/:?*""<>|", vbNewLine), MsgBoxStyle.Exclamation, TL("Invalid ProfitView Name"))
                Return False
            End If

            ' Spaces are stripped before the identifier test, so "My View" is tested as "MyView"
            ' and passes.
            If Not OTVBA2016.CIDE.IsValidNETName(sTrendName.Replace(" ", "")) Then
                MsgBox(TL("Invalid ProfitView name."), MsgBoxStyle.Information, TL("Invalid ProfitView Name"))
                Return False
            End If
            If Editor.TextEditorControl.IsValidKeyWord(sTrendName) Then
                MsgBox(TL("This name is a reserved keyword."), MsgBoxStyle.Information, TL("Reserved Name"))
                Return False
            End If

            Return True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Function

    ''' <summary>
    ''' Encodes a timeframe as a one-letter prefix plus the compression, e.g. weekly 2 gives "W2".
    ''' Minutes get no prefix, so 5 minutes gives "5". DecodeTimeframe reverses this mapping.
    ''' </summary>
    Public Function CodeTimeframe(nPeriodicity As enuPeriodicity, nCompression As Int16) As String Implements DrasaDex.IDynamicTrendManager.CodeTimeframe
        Dim sNativeEx As String = String.Empty

        Try
            Dim sTimeframe As String

            Select Case nPeriodicity
                Case enuPeriodicity.enuPeriodDaily
                    sTimeframe = "D" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodWeekly
                    sTimeframe = "W" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodMonthly
                    sTimeframe = "M" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodMinutes
                    sTimeframe = nCompression.ToString()
                Case enuPeriodicity.enuPeriodPointAndFigure
                    sTimeframe = "P" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodTicks
                    sTimeframe = "T" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodSpread
                    sTimeframe = "S" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodRenko
                    sTimeframe = "R" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodEquivolumeAggregated
                    sTimeframe = "E" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodEquivolume
                    sTimeframe = "X" & nCompression.ToString()
                Case enuPeriodicity.enuPeriodHeikinAshi
                    sTimeframe = "H" & nCompression.ToString()
                Case Else
                    ' Any periodicity not listed raises here, so no code is returned for it.
                    Throw New ApplicationException("Tiframe not supported for easy columns.")
            End Select

            Return sTimeframe

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Function

    ''' <summary>
    ''' Decodes the first character case-insensitively, so "w2" and "W2" both give weekly 2. "M"
    ''' means monthly, because minutes are written as a bare number.
    ''' </summary>
    Public Function DecodeTimeframe(sCode As String, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Int16) As Boolean Implements DrasaDex.IDynamicTrendManager.DecodeTimeframe
        Dim sNativeEx As String = String.Empty

        Try
            ' An empty code raises at Chars(0).
            Select Case Char.ToUpper(sCode.Chars(0))
                Case ("D"c)
                    nPeriodicity = enuPeriodicity.enuPeriodDaily
                    ' Int16.Parse raises when the text after the prefix is not a whole number
                    ' within Int16 range, e.g. "D40000".
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("W"c)
                    nPeriodicity = enuPeriodicity.enuPeriodWeekly
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("M"c)
                    nPeriodicity = enuPeriodicity.enuPeriodMonthly
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("P"c)
                    nPeriodicity = enuPeriodicity.enuPeriodPointAndFigure
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("T"c)
                    nPeriodicity = enuPeriodicity.enuPeriodTicks
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("S"c)
                    nPeriodicity = enuPeriodicity.enuPeriodSpread
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("R"c)
                    nPeriodicity = enuPeriodicity.enuPeriodRenko
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("E"c)
                    nPeriodicity = enuPeriodicity.enuPeriodEquivolumeAggregated
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("X"c)
                    nPeriodicity = enuPeriodicity.enuPeriodEquivolume
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case ("H"c)
                    nPeriodicity = enuPeriodicity.enuPeriodHeikinAshi
                    nCompression = Int16.Parse(sCode.Substring(1))
                Case Else
                    ' A code with no known prefix is read as minutes only if the whole string is
                    ' numeric, e.g. "15" gives minutes 15, while "Z3" returns False.
                    If IsNumeric(sCode) Then
                        nPeriodicity = enuPeriodicity.enuPeriodMinutes
                        nCompression = Int16.Parse(sCode)
                    Else
                        Return False
                    End If
            End Select

            Return True

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Function
#End Region

#Region " Interpreter/User Method  "
    ''' <summary>
    ''' Draw entry point. It delegates to ParseDynamicTrendData and passes Nothing for the
    ''' trend-name output, because the caller needs only the flag, colors and values.
    ''' </summary>
    Public Function ExtractDrawInfo(nActivePeriodicity As enuPeriodicity, nActiveCompression As Integer, sTrendData As String,
                  ByRef bDisplayNumericValues As Boolean,
                  ByRef anColors() As Integer, ByRef anValues() As Integer) As Integer Implements DrasaDex.IDynamicTrendManager.ExtractDrawInfo
        Dim sNativeEx As String = String.Empty

        Try
            Return ParseDynamicTrendData(nActivePeriodicity, nActiveCompression,
                          sTrendData, Nothing,
                          bDisplayNumericValues, anColors, anValues)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeEx)
            Call LogError(ex, Err.Number, Err.Description,
                      ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sNativeEx, False)
        End Try
    End Function

    ''' <summary>
    ''' Parses "sort:trendName:sub1:sub2..." where each sub is "timeframe/sort/v1/v2...". It returns
    ''' the color count for the first sub that matches the active timeframe, and 0 in every other
    ''' case.
    ''' </summary>
    Private Function ParseDynamicTrendData(nActivePeriodicity As enuPeriodicity, nActiveCompression As Integer, sTrendData As String,
                  ByRef sTrendName As String,
                  ByRef bDisplayNumericValues As Boolean,
                  ByRef anColors() As Integer, ByRef anValues() As Integer) As Integer

        Dim asData() As String
        Dim nSort As Integer
        Dim oTrend As DrasaDex.IDynamicTrend
        Dim lPeriodIndex As Integer
        Dim i As Integer

        ' The two API modes, an unauthorized user, and a null or empty string all give 0 before
        ' any parsing.
        If goGlobals.Mode = enuMode.OTAPI OrElse goGlobals.Mode = enuMode.MKCAPI Then Return 0
        If Not goSecurity.AuthorizedProfitView() Then Return 0
        If sTrendData Is Nothing Then Return 0
        If sTrendData = "" Then Return 0

        asData = Split(sTrendData, ":")
        ' At least a sort key, a name and one sub-column are required, e.g. "3:Trend1:D1/7/10".
        If asData.Length < 3 Then Return 0
        If asData(0).Length = 0 Then Return 0
        If Not IsNumeric(asData(0)) Then Return 0
        nSort = Integer.Parse(asData(0))

        sTrendName = asData(1)
        If Not TryGetTrend(sTrendName, oTrend) Then Return 0

        lPeriodIndex = -1
        ' The active timeframe must be one of goVote's configured periods; the index found only
        ' acts as this gate.
        For i = 0 To goVote.NumPeriods - 1
            If goVote.Period(i).Periodicity = nActivePeriodicity And goVote.Period(i).Compression = nActiveCompression Then
                lPeriodIndex = i
                Exit For
            End If
        Next
        If lPeriodIndex < 0 Then Return 0

        ' Sub-columns are tried in order from index 2, and empty ones are skipped. With
        ' "3:T:W1/5/1:D1/7/10/20" and daily 1 active, the W1 sub fails and the D1 sub sets nSort
        ' to 7 and anValues to {10, 20}.
        For i = 2 To asData.Length - 1
            If asData(i).Length = 0 Then Continue For
            If ParseDynamicTrendColorData(asData(i), nActivePeriodicity, nActiveCompression, nSort, anValues, anColors) Then
                ' The trend turns the parsed values into colors. A failed conversion gives 0 even
                ' if later sub-columns would match.
                If Not oTrend.ConvertValuesToColors(anValues, anColors) Then Return 0
                bDisplayNumericValues = oTrend.DisplayNumericValues
                Return anColors.Length
            End If
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Splits one sub-column on "/", then requires its timeframe code to decode to exactly the
    ''' active periodicity and compression. On a match it overwrites nSort and fills anValues from
    ''' the remaining fields.
    ''' </summary>
    Private Function ParseDynamicTrendColorData(sSubColumn As String,
                  nActivePeriodicity As enuPeriodicity, nActiveCompression As Integer,
                  ByRef nSort As Integer, ByRef anValues() As Integer, ByRef anColors() As Integer) As Boolean
        Dim asData() As String
        Dim i As Integer
        Dim nCompression As Int16
        Dim nPeriodicity As enuPeriodicity

        asData = Split(sSubColumn, "/")
        If asData.Length >= 2 Then

            ' Decoding goes through the global manager, not this instance.
            If Not goDynamicTrendManager.DecodeTimeframe(asData(0), nPeriodicity, nCompression) Then
                Return False
            End If
            If nPeriodicity <> nActivePeriodicity Or nCompression <> nActiveCompression Then
                Return False
            End If

            If Not IsNumeric(asData(1)) Then Return False
            nSort = Integer.Parse(asData(1))

            ' There is one slot per value after the timeframe and sort fields, e.g. "D1/7/10/20"
            ' has 4 parts, so index 0 To 1 gives 2 slots. With exactly 2 parts the arrays are
            ' empty and True is still returned.
            ReDim anValues(asData.Length - 3)
            ReDim anColors(asData.Length - 3)

            For i = 0 To asData.Length - 3
                ' A single non-numeric value rejects the whole sub-column, and the arrays are left
                ' partly filled.
                If Not IsNumeric(asData(i + 2)) Then Return False
                anValues(i) = Integer.Parse(asData(i + 2))
            Next
            Return True
        End If
    End Function
#End Region

#Region " Utility Methods  "
#Region " Save/Load/Draw/etc Methods "
    Private Sub DeleteAllTrendFiles()
        Dim asFiles() As String

        ' The check is done first because Kill with a wildcard that matches nothing raises a
        ' file-not-found error.
        asFiles = Directory.GetFiles(msPath, "*" & DT_TREND_FILE_EXTENSION)
        If asFiles.Length = 0 Then Exit Sub

        Kill(msPath & "*" & DT_TREND_FILE_EXTENSION)
    End Sub

    ''' <summary>
    ''' Hands the folder and the trend-file extension to the shared utility, which replaces
    ''' installed trend files. It runs inside Load before the files are listed, so whatever it
    ''' replaces is what gets loaded.
    ''' </summary>
    Private Sub ReplaceTrendFiles()
        Dim oUtility As New CUtility

        Call oUtility.ReplaceFiles(msPath, "ReplacedProfitViewFiles", DT_TREND_FILE_EXTENSION, AppPath() & "\\OT.otd",
                "INI", "ProfitViewVersion",
                TL("Nirvana has made some important improvements to the installed ProfitViews:"),
                TL("Replaced ProfitViews"), False)
    End Sub

    ''' <summary>
    ''' Reads the default trend name from the settings XML. An empty document leaves msDefaultTrend
    ''' unchanged.
    ''' </summary>
    Private Sub LoadSettings(sFile As String)
        Dim oDoc As New Xml.XmlDocument
        Dim sVersion As String
        Dim oNode As XmlNode
        Dim oRootNode As XmlNode

        ' With no resolver, the document does not fetch external DTDs or entities while loading.
        oDoc.XmlResolver = Nothing
        Call oDoc.Load(sFile)

        If oDoc.InnerXml.Length = 0 Then Exit Sub

        'Version.  No version = 0.  Otherwise read from the file.
        oRootNode = oDoc.SelectSingleNode("/Settings")
        sVersion = GetXMLValue(oRootNode, "@ProfitViewFileVersion")

        oNode = oDoc.SelectSingleNode("/Settings/Defaults")
        msDefaultTrend = GetXMLValue(oNode, "@DefaultProfitView")
    End Sub

    ''' <summary>
    ''' Writes &lt;Settings ProfitViewFileVersion="1"&gt;&lt;Defaults
    ''' DefaultProfitView="..."/&gt;&lt;/Settings&gt; to a side file, e.g. "Settings.txttmp", and
    ''' then moves it over the real file. If a write step fails before the delete, the old settings
    ''' are left in place.
    ''' </summary>
    Private Sub SaveSettings(sFile As String)
        Dim sTempFile As String
        Dim oSW As Xml.XmlTextWriter
        Dim ex As Exception

        sTempFile = sFile & "tmp"
        If File.Exists(sTempFile) Then
            Call File.Delete(sTempFile)
        End If

        oSW = New Xml.XmlTextWriter(sTempFile, System.Text.Encoding.UTF8)
        Try
            With oSW
                Call .WriteStartDocument()
                Call XMLNewLine(oSW, 0)
                Call .WriteStartElement("Settings")
                Call .WriteAttributeString("ProfitViewFileVersion", CURRENT_DTREND_FILE_VERSION.ToString)
                Call XMLNewLine(oSW, 1)
                Call .WriteStartElement("Defaults")
                Call .WriteAttributeString("DefaultProfitView", msDefaultTrend)
                Call .WriteEndElement()
                Call XMLNewLine(oSW, 0)
                Call .WriteEndElement()
                Call .WriteEndDocument()
            End With

            If File.Exists(sFile) Then Call File.Delete(sFile)
            ' The writer must be closed before the rename, because it still holds the temp file
            ' open. It is set to Nothing so Finally does not close it a second time.
            Call oSW.Close()
            oSW = Nothing
            FileSystem.Rename(sTempFile, sFile)
        Catch ex
            Call LogError(ex, Err.Number, Err.Description, True)
        Finally
            If oSW IsNot Nothing Then Call oSW.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Clears only the read-only bit on top-level files and keeps the other attributes, e.g.
    ''' ReadOnly|Archive becomes Archive. A missing folder is skipped.
    ''' </summary>
    Private Sub MakeDirectoryFilesReadWrite(sPath As String)
        Dim sFiles() As String
        Dim nAttr As FileAttributes
        Dim sFile As String

        If Not Directory.Exists(sPath) Then Exit Sub

        'Get all of the files in the given directory:
        sFiles = Directory.GetFiles(sPath, "*.*", SearchOption.TopDirectoryOnly)

        'Set all files to read/write:
        For Each sFile In sFiles
            nAttr = File.GetAttributes(sFile)
            If (nAttr And FileAttributes.ReadOnly) <> 0 Then
                Call File.SetAttributes(sFile, nAttr And Not FileAttributes.ReadOnly)
            End If
        Next
    End Sub
#End Region
#End Region
End Class
