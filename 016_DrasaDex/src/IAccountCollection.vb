' Holds accounts keyed by name, with add, remove, lookup and clear operations, a default indexer
' by name, a list of all accounts, and one account that SetDefaultAccount marks as the default.
Option Explicit On

<System.Runtime.InteropServices.Guid("D7B5D53F-0463-427C-BD9F-634FB6008884")> _
Public Interface IAccountCollection

    Sub ClearAccounts()
    Sub RemoveAccount(sAccountName As String)
    Function ContainsAccount(sAccountName As String) As Boolean
    Sub AddAccount(sAccountName As String, oAccount As IAccount)
    Function GetAccountNames(ByRef asAccountNames() As String) As Integer
    Function SetDefaultAccount(sAccountName As String) As Boolean

    Default Property Account(sAccountName As String) As IAccount
    ReadOnly Property DefaultAccount() As IAccount
    ReadOnly Property Accounts() As List(Of IAccount)
    ReadOnly Property NumAccounts() As Integer

End Interface
