Option Explicit On

' A field of a data record by name or ordinal, or the default when it is NULL.
Public Module modNullFunctions

    ''' <summary>
    ''' A String picks the field by name, and anything else goes through CInt as the ordinal: "2"
    ''' looks up a field named 2, while 2.0 reads ordinal 2.
    ''' </summary>
    Private Function FieldValue(ByVal rs As IDataRecord, ByVal vField As Object) As Object
        If TypeOf vField Is String Then Return rs(CStr(vField))
        Return rs(CInt(vField))
    End Function

    Public Function DateScreenForNull(ByVal rs As IDataRecord, ByVal vField As Object, ByVal dDefault As Date) As Date
        Dim v As Object = FieldValue(rs, vField)
        Return If(IsDBNull(v), dDefault, CDate(v))
    End Function

    ''' <summary>
    ''' Only DBNull yields nDefault; a stored value outside the Short range, such as 40000, makes
    ''' CShort throw.
    ''' </summary>
    Public Function Int16ScreenForNull(ByVal rs As IDataRecord, ByVal vField As Object, ByVal nDefault As Short) As Short
        Dim v As Object = FieldValue(rs, vField)
        Return If(IsDBNull(v), nDefault, CShort(v))
    End Function

    Public Function StringScreenForNull(ByVal rs As IDataRecord, ByVal vField As Object, ByVal sDefault As String) As String
        Dim v As Object = FieldValue(rs, vField)
        Return If(IsDBNull(v), sDefault, CStr(v))
    End Function

End Module
