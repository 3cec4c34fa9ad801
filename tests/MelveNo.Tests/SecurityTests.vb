Imports System.Reflection
Imports DrasaDex
Imports Xunit

Public Class SecurityTests

    ' The licence check stays in force: after Initialize no licensed feature, library or symbol type is authorized.
    <Fact>
    Public Sub EveryAuthorizedCheckRefuses()
        Dim oSecurity As New CSecurity
        oSecurity.Initialize()
        Dim aoChecks = GetType(CSecurity).GetMethods(BindingFlags.Public Or BindingFlags.Instance).Where(Function(m) m.Name.Contains("Authorized")).ToList()
        Assert.True(aoChecks.Count > 20)
        For Each oCheck In aoChecks
            Dim aoArgs = oCheck.GetParameters().Select(Function(p) If(p.ParameterType.IsEnum, [Enum].GetValues(p.ParameterType).GetValue(0), CObj(1))).ToArray()
            Assert.False(CBool(oCheck.Invoke(oSecurity, aoArgs)), oCheck.Name)
        Next
        Assert.True(oSecurity.OTXpress)
        Assert.Equal(0, oSecurity.CustomerNumber)
    End Sub

End Class
