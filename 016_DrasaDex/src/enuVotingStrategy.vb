' Voting strategy choices fixed by declaration order, from ClassicOT at 0 through ARM2R4 at 4.
Imports System.Runtime.InteropServices

<Guid("B9C6C739-F3B7-4DFF-94D7-AA228D6E10A8")>
Public Enum enuVotingStrategy
    enuVotingStrategyClassicOT = 0
    enuVotingStrategySystemsOnly
    enuVotingStrategyARM2R2
    enuVotingStrategyARM2R3
    enuVotingStrategyARM2R4
End Enum
