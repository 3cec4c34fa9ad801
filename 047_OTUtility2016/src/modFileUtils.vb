Option Explicit On

' Folder copies (backups of settings folders).
Public Module modFileUtils

    Public Enum enuOverwriteMode
        Never = 0
        Always = 1
        IfNewer = 2
        ' the spellings callers use
        eOverwriteAlways = Always
        enuOverwriteAlways = Always
    End Enum

    ' Copies the files of sSource (with its subfolders when bRecursive) into sDest, making the
    ' folders; bFlatten puts all files into sDest itself, bMove deletes each source file once copied.
    ' An existing target file is replaced as nOverwrite says.
    Public Sub CopyDirectory(ByVal sSource As String, ByVal bRecursive As Boolean, ByVal sDest As String, ByVal bFlatten As Boolean, ByVal bMove As Boolean, ByVal nOverwrite As enuOverwriteMode)
        Dim asFolders() As String = IO.Directory.GetDirectories(sSource) ' before sDest is made: it may lie inside sSource (a backup folder)
        IO.Directory.CreateDirectory(sDest)
        For Each sFile As String In IO.Directory.GetFiles(sSource)
            Dim sTarget As String = IO.Path.Combine(sDest, IO.Path.GetFileName(sFile))
            If IO.File.Exists(sTarget) AndAlso (nOverwrite = enuOverwriteMode.Never OrElse (nOverwrite = enuOverwriteMode.IfNewer AndAlso IO.File.GetLastWriteTime(sTarget) >= IO.File.GetLastWriteTime(sFile))) Then Continue For
            IO.File.Copy(sFile, sTarget, True)
            If bMove Then IO.File.Delete(sFile)
        Next
        If bRecursive Then
            For Each sFolder As String In asFolders
                CopyDirectory(sFolder, True, If(bFlatten, sDest, IO.Path.Combine(sDest, IO.Path.GetFileName(sFolder))), bFlatten, bMove, nOverwrite)
            Next
        End If
    End Sub

    ' Moves sSource over sDest (replacing it), trying nTries times a second apart while a file is in use.
    Public Sub RenameFile(ByVal sSource As String, ByVal sDest As String, ByVal nTries As Integer)
        For nTry As Integer = 1 To Math.Max(nTries, 1)
            Try
                If IO.File.Exists(sDest) Then IO.File.Delete(sDest)
                IO.File.Move(sSource, sDest)
                Exit Sub
            Catch ex As IO.IOException When nTry < nTries
                Threading.Thread.Sleep(1000)
            End Try
        Next
    End Sub

End Module
