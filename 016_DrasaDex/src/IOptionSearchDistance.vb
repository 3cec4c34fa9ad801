' Holds one distance rule between two legs: minimum and maximum strike and expiration distances,
' all Integers, with binary streaming and a typed CompareTo.
Imports System.IO
Imports System.Runtime.InteropServices

<Guid("1C417A5F-043A-411C-A9A7-77EF3760457B")> _
Public Interface IOptionSearchDistance
    Sub ToBinary(ByVal oWriter As BinaryWriter)
    Sub FromBinary(ByVal oReader As BinaryReader)
    Function CompareTo(ByVal oDistance As IOptionSearchDistance) As Integer

    Property Leg1 As Integer
    Property Leg2 As Integer
    Property MinStrikeDistance As Integer
    Property MinExpirationDistance As Integer
    Property MaxStrikeDistance As Integer
    Property MaxExpirationDistance As Integer
End Interface
