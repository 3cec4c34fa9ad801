' One batch of real-time field changes, where nNumFields is stored separately and nothing here
' makes it match the length of either array.
Imports System.Runtime.InteropServices

<Guid("10C66866-EA3B-44CD-AD8A-71326B1E76D5")>
Public Structure t_RTFieldChange
    Public nNumFields As Short
    Public anFields() As enuField
    <MarshalAs(UnmanagedType.SafeArray, SafeArraySubType:=VarEnum.VT_VARIANT)> Public aoValues() As Object
    ''' <summary>
    ''' Marshals as a VARIANT_BOOL, in which True is -1.
    ''' </summary>
    <MarshalAs(UnmanagedType.VariantBool)> Public bCorrection As Boolean
End Structure
