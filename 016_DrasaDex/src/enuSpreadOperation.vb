''' <summary>
''' Operations for combining two series, where the AB and BA variants fix the order of the operands.
''' </summary>
Public Enum enuSpreadOperation
    None = 0
    Addition = 1
    SubtractionAB = 2
    SubtractionBA = 3
    Multiplication = 4
    DivisionAB = 5
    DivisionBA = 6
End Enum
