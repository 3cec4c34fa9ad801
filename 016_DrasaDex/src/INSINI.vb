' Declares typed settings storage keyed by section and item. Initialize takes a DAO database and a
' path, Save and Load pairs cover dates, strings, Booleans, Integers, Singles and blobs, and each
' Load method takes a default. Further methods read and write strings and Booleans in an INI file
' at a path the caller gives, and CopyTableDataFromExternalDB copies a table's data into a given
' destination database. DeleteSection and DeleteItem remove entries, and Dispose ends use.
Option Explicit On
''' <summary>
''' Because of the Obsolete attribute, every reference to INSINI raises a build warning that carries
''' its message. SaveLong and LoadLong carry a 32-bit Integer, range -2147483648 to 2147483647, not
''' a 64-bit Long.
''' </summary>
<System.Runtime.InteropServices.Guid("98100784-363F-47BC-A57D-81B94F790D20"), Obsolete("Please use CINI directly. INSINI is only meant to be used in VB60!")>
Public Interface INSINI

    'UICOMPLETED
    Sub Initialize(ByVal oDB As dao.Database, ByVal sPath As String)

    'UICOMPLETED
    Sub DeleteSection(ByVal sSection As String)


    'UICOMPLETED
    Sub DeleteItem(ByVal sSection As String, ByVal sItem As String)

    'UICOMPLETED
    Sub Dispose()

    'UICOMPLETED
    Sub SaveDate(ByVal sSection As String, ByVal sItem As String, ByVal dData As Date)

    'UICOMPLETED
    Function LoadDate(ByVal sSection As String, ByVal sItem As String, ByVal dDefaultData As Date) As Date

    'UICOMPLETED
    Sub SaveString(ByVal sSection As String, ByVal sItem As String, ByVal sData As String)

    'UICOMPLETED
    Function LoadString(ByVal sSection As String, ByVal sItem As String, ByVal sDefaultData As String) As String

    'UICOMPLETED
    Sub SaveBoolean(ByVal sSection As String, ByVal sItem As String, ByVal bData As Boolean)

    'UICOMPLETED
    Function LoadBoolean(ByVal sSection As String, ByVal sItem As String, ByVal bDefaultData As Boolean) As Boolean

    'UICOMPLETED
    Sub SaveLong(ByVal sSection As String, ByVal sItem As String, ByVal nData As Integer)

    'UICOMPLETED
    Function LoadLong(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultData As Integer) As Integer

    'UICOMPLETED
    Sub SaveSingle(ByVal sSection As String, ByVal sItem As String, ByVal fData As Single)

    'UICOMPLETED
    Function LoadSingle(ByVal sSection As String, ByVal sItem As String, ByVal fDefaultData As Single) As Single

    'UICOMPLETED
    Sub SaveBlob(ByVal sSection As String, ByVal sItem As String, ByVal oBlob As Object)

    'UICOMPLETED
    Function LoadBlob(ByVal sSection As String, ByVal sItem As String, ByVal oBlob As Object) As Object

    'UICOMPLETED
    Sub SaveStringToIniVB6(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sValue As String)

    'UICOMPLETED
    Function LoadStringFromIniVB6(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String

    'UICOMPLETED
    Function LoadStringBooleanFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bDefault As Boolean) As Boolean

    'UICOMPLETED
    Sub SaveStringBooleanToIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bNewValue As Boolean)

    Function CopyTableDataFromExternalDB(ByVal dbDest As dao.Database, ByVal sTable As String, ByVal sSourceName As String, ByVal sSection As String) As Boolean

End Interface
