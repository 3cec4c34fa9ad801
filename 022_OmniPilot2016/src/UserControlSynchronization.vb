''' <summary>
''' Declares an empty class with no members and no behavior.
''' </summary>
Public Class UserControlSynchronization

End Class
