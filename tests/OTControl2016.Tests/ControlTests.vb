Imports DrasaDex
Imports OTControl2016
Imports Xunit

''' <summary>
''' StartOT is checked against the program's real start: the walk-forward and signal-watch globals
''' must be the control classes, and they must work on a profile that was just made.
''' </summary>
Public Class ControlTests

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTControl2016.Tests.log")
    End Sub

    ' OmniPilot's StartOT finds the control objects by their ProgIds over the engines the program's start set
    <Fact>
    Public Sub StartOTFindsTheControlObjectsByProgIdAndTheyDriveTheEngine()
        ' Starts the program once and makes a new profile whose focus list holds QQV.
        Dim sProfile As String = WalkForwardTests.StartWithProfile("QQV")
        Assert.True(OTOmniPilotLanguage2016._CMisc.StartOT())
        Assert.IsType(Of CCTRLWalkForward)(OTOmniPilotLanguage2016.modMain.goWalkForward)
        Assert.IsType(Of CCTRLSignalWatch)(OTOmniPilotLanguage2016.modMain.goSignalWatch)
        Assert.True(OTOmniPilotLanguage2016._CMisc.OpenProfile(sProfile))
        Assert.Equal(sProfile, OTOmniPilotLanguage2016.modMain.goWalkForward.ProfileName)
        OTOmniPilotLanguage2016.modMain.goWalkForward.RunToDoDefault(True)
        ' The new profile has no lists, but QQV is found through the focus-list row added in
        ' StartWithProfile.
        Assert.Empty(OTOmniPilotLanguage2016.modMain.goSignalWatch.GetProfileLists(sProfile))
        Assert.True(OTOmniPilotLanguage2016.modMain.goSignalWatch.SymbolExists("QQV"))
    End Sub

End Class
