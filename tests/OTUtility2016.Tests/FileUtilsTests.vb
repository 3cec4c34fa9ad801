Imports System.IO
Imports OTUtility2016
Imports Xunit

Public Class FileUtilsTests

    <Fact>
    Public Sub BackupCopyTakesSubfoldersAndOverwritesOnlyWhenAsked()
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), "otu_copy" & Guid.NewGuid.ToString("N"))
        Dim sSource As String = Path.Combine(sRoot, "src"), sDest As String = Path.Combine(sRoot, "dst")
        Directory.CreateDirectory(Path.Combine(sSource, "sub"))
        File.WriteAllText(Path.Combine(sSource, "a.txt"), "new")
        File.WriteAllText(Path.Combine(sSource, "sub", "b.txt"), "b")
        Directory.CreateDirectory(sDest)
        File.WriteAllText(Path.Combine(sDest, "a.txt"), "old")

        ' With Never, the existing a.txt keeps "old", while sub/b.txt, which is absent from the
        ' destination, is still copied with its subfolder.
        modFileUtils.CopyDirectory(sSource, True, sDest, False, False, modFileUtils.enuOverwriteMode.Never)
        Assert.Equal("old", File.ReadAllText(Path.Combine(sDest, "a.txt")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(sDest, "sub", "b.txt")))
        ' The same copy with eOverwriteAlways replaces a.txt with the source's "new".
        modFileUtils.CopyDirectory(sSource, True, sDest, False, False, modFileUtils.enuOverwriteMode.eOverwriteAlways)
        Assert.Equal("new", File.ReadAllText(Path.Combine(sDest, "a.txt")))
        ' Removes the whole temp tree; the removal is skipped when an assertion above fails.
        Directory.Delete(sRoot, True)
    End Sub

End Class
