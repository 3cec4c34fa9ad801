Option Explicit On

' One window of a dynamic GA run: the dates whose samples are trained together.
<Serializable()>
Public Class CDynamicGA
    Public StartDataCollection As Date
    Public EndDataCollection As Date
End Class
