' Holds option-search settings: an objective with a highest flag, strike and expiration offset
' windows, and flags for crossing ATM, expiration and weekly options. It also holds lists of
' equivalency and distance rules, with cloning, binary streaming, typed comparison and a Dirty
' flag.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices

<Guid("506B9657-9E91-44C6-88DD-F57D5894C0C0")> _
Public Interface IOptionSearchSettings

    ''' <summary>
    ''' Implicit values 0 to 6 in declaration order, so enuRewardRisk is 5 and enuTotalValue 6.
    ''' </summary>
    <Guid("E3B841C5-84C5-44E6-8CAD-2C52CC69CDFA")> _
    Enum enuOptionSearchObjective
        enuMargin = 0
        enuGainPercent
        enuGainDollar
        enuRiskDollar
        enuRiskPercent
        enuRewardRisk
        enuTotalValue
    End Enum

    Sub ToBinary(ByVal oWriter As BinaryWriter)
    Sub FromBinary(ByVal oReader As BinaryReader)
    Function Clone() As IOptionSearchSettings
    Function CompareTo(ByVal oSettings As IOptionSearchSettings) As Integer
    ''' <summary>
    ''' Equivalencies and Distances are ReadOnly properties, so through this interface these two
    ''' methods are how new lists are handed in.
    ''' </summary>
    Sub UpdateEquivalencies(ByVal listEquivalencies As List(Of IOptionSearchEquivalency))
    Sub UpdateDistances(ByVal listDistances As List(Of IOptionSearchDistance))

    ReadOnly Property Dirty As Boolean
    Property SearchOptionSpace As Boolean
    Property SearchObjective As enuOptionSearchObjective
    Property Highest As Boolean
    Property AllowCrossATM As Boolean
    Property AllowExpiration As Boolean
    Property StrikeMinOffset As Integer
    Property StrikeMaxOffset As Integer
    Property ExpMinOffset As Integer
    Property ExpMaxOffset As Integer
    Property AllowWeeklyOptions As Boolean
    ReadOnly Property Equivalencies As List(Of IOptionSearchEquivalency)
    ReadOnly Property Distances As List(Of IOptionSearchDistance)
End Interface
