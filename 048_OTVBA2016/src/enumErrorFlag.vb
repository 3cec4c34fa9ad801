''' <summary>
''' Three error flags, two of them for a line name that is duplicated or missing.
''' </summary>
Public Enum enumErrorFlag
    DuplicateLineName
    MissingLineName
    InvalidInStop
End Enum
