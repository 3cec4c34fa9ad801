Option Explicit On

' Opens a compiled help file (.chm) at its contents, index, search or a topic.
Public Class CHTMLHelp

    ''' <summary>
    ''' Each method passes the file and a HelpNavigator to Help.ShowHelp. oParent is the control
    ''' that the help window belongs to.
    ''' </summary>
    Public Shared Sub DisplayContents(ByVal oParent As Control, ByVal sHelpFile As String)
        Help.ShowHelp(oParent, sHelpFile, HelpNavigator.TableOfContents)
    End Sub

    Public Shared Sub DisplayIndex(ByVal oParent As Control, ByVal sHelpFile As String)
        Help.ShowHelp(oParent, sHelpFile, HelpNavigator.Index)
    End Sub

    Public Shared Sub DisplaySearch(ByVal oParent As Control, ByVal sHelpFile As String)
        ' The empty parameter opens the search pane of the .chm without a search string.
        Help.ShowHelp(oParent, sHelpFile, HelpNavigator.Find, "")
    End Sub

    Public Shared Sub DisplayTopic(ByVal oParent As Control, ByVal sHelpFile As String, ByVal sTopic As String)
        ' sTopic is passed unchanged as the topic to open inside the help file.
        Help.ShowHelp(oParent, sHelpFile, HelpNavigator.Topic, sTopic)
    End Sub

End Class
