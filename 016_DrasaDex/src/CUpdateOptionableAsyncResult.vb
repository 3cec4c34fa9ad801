Option Explicit On

' Handed to IOptionsDataManager.UpdateOptionableAsyncCallback when an asynchronous optionable update ends.
Public Class CUpdateOptionableAsyncResult
End Class
