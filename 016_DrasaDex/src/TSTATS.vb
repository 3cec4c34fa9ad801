Option Explicit On

' Voted signal and its backtest (bt*) / forward-test (ft*) statistics of one symbol and period.
<System.Runtime.InteropServices.Guid(TSTATS_GUID)>
Public Structure TSTATS
    Dim sStrategy As String
    Dim sig As Integer
    Dim sigOP As Integer
    Dim SigType As Integer
    ''' <summary>
    ''' adv and nAdvCutoff are Short, unlike the Integer counts, so they hold values only up to
    ''' 32767.
    ''' </summary>
    Dim adv As Short
    Dim nAdvCutoff As Short
    Dim DaysInSig As Integer
    Dim DSSRank As Integer
    Dim Fulcrum As Boolean
    Dim BarsPerYear As Integer
    Dim fATR As Single
    Dim fBTAvgPerTrade As Single
    Dim lGSig As Integer
    Dim fGSigCount As Single
    ''' <summary>
    ''' Each bt field has an ft twin of the same name and type, btnp with ftnp through btzs with
    ''' ftzs, so code can fill or read both sides the same way.
    ''' </summary>
    Dim btnp As Single
    Dim btapr As Single
    Dim bthr As Single
    Dim btnt As Integer
    Dim btnl As Integer
    Dim btns As Integer
    Dim btpt As Single
    Dim btpl As Single
    Dim btps As Single
    Dim bttdays As Integer
    Dim btzs As Single
    Dim ftnp As Single
    Dim ftapr As Single
    Dim fthr As Single
    Dim ftnt As Integer
    Dim ftnl As Integer
    Dim ftns As Integer
    Dim ftpt As Single
    Dim ftpl As Single
    Dim ftps As Single
    Dim fttdays As Integer
    Dim ftzs As Single
    Dim dBTBeginDate As Date ' 015 CAnalyze: first bar of the backtest
End Structure
