' A block of a voting strategy: named, identified, switched on or off, with its own settings dialog.
Public MustInherit Class CStrategyBlockBase
    Public Delegate Sub DelegateAddStrategyFinderParameter(ByVal asParam() As String, ByVal nType As enuFieldType, ByVal bDisplayValues As Boolean, ByVal fDisplayMin As Single, ByVal fDisplayMax As Single, ByVal fDisplayIncrement As Single)

    Public Overridable Property Name As String = ""
    Public Overridable Property UniqueID As String = ""
    Public Overridable Property BlockChecked As Boolean = True
    ' The easy setup shown for the block's signals; empty for the default one.
    Public Overridable Property Setup As String = ""

    ' Shows the block's settings for the profile and saves them to sPath; True when they changed.
    Public MustOverride Function EditSettings(ByVal sProfileName As String, ByVal sPath As String, ByVal oParent As Object) As Boolean

End Class
