' Holds a rule comparing leg pair A1/A2 with leg pair B1/B2 through one operator. It streams
' through ToBinary/FromBinary and orders through a typed CompareTo.
Imports System.IO
Imports System.Runtime.InteropServices

<Guid("B93384BE-0E91-428E-9AFB-AE87218E56B2")> _
Public Interface IOptionSearchEquivalency
    ''' <summary>
    ''' Explicit values 0 to 4 run in order from less-than to greater-than, with enuEqual at 2.
    ''' </summary>
    <Guid("AFE170D4-2510-46BD-A55B-579C0C3666C3")> _
    Enum enuLegOperator
        enuLess = 0
        enuLessOrEqual = 1
        enuEqual = 2
        enuGreaterOrEqual = 3
        enuGreater = 4
    End Enum

    Sub ToBinary(ByVal oWriter As BinaryWriter)
    Sub FromBinary(ByVal oReader As BinaryReader)
    Function CompareTo(ByVal oEquivalency As IOptionSearchEquivalency) As Integer

    Property LegA1 As Integer
    Property LegA2 As Integer
    Property LegB1 As Integer
    Property LegB2 As Integer
    Property LegOperator As enuLegOperator
End Interface
