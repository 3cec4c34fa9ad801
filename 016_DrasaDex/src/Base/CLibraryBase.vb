Public Class CLibraryBase
End Class
