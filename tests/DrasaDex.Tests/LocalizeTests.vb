Imports Xunit

Public Class LocalizeTests

    <Fact>
    Public Sub TLFillsArgumentsAndEscapes()
        ' %10 is filled with the tenth argument rather than %1 followed by "0", and \t and \n
        ' become a tab and a newline.
        Assert.Equal("a 1\tb" & vbNewLine & "10", modLocalize.TL("a %1\tb\n%10", 1, 2, 3, 4, 5, 6, 7, 8, 9, 10).Replace(vbTab, "\t"))
    End Sub

End Class
