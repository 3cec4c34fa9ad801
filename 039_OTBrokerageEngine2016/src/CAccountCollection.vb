Imports DrasaDex

' The accounts of a paper client by name, one of them the default (CPaperClient).
Public Class CAccountCollection
	Implements IAccountCollection

	''' <summary>
	''' The accounts, in the order they were added. AddAccount does not check names, so a name can
	''' appear twice; lookups, removal and Account then use the first match.
	''' </summary>
	Private ReadOnly moAccounts As New List(Of IAccount)

	Public Sub ClearAccounts() Implements IAccountCollection.ClearAccounts
		moAccounts.Clear()
	End Sub

	Public Sub RemoveAccount(sAccountName As String) Implements IAccountCollection.RemoveAccount
		' A name that is not present gives Nothing, and Remove(Nothing) removes nothing. Only the
		' first account with a matching name is removed.
		moAccounts.Remove(Account(sAccountName))
	End Sub

	Public Function ContainsAccount(sAccountName As String) As Boolean Implements IAccountCollection.ContainsAccount
		Return Account(sAccountName) IsNot Nothing
	End Function

	Public Sub AddAccount(sAccountName As String, oAccount As IAccount) Implements IAccountCollection.AddAccount
		' The key overwrites the account's own name, so a lookup by sAccountName finds it.
		oAccount.AccountName = sAccountName
		moAccounts.Add(oAccount)
	End Sub

	Public Function GetAccountNames(ByRef asAccountNames() As String) As Integer Implements IAccountCollection.GetAccountNames
		asAccountNames = moAccounts.Select(Function(a) a.AccountName).ToArray()
		Return asAccountNames.Length
	End Function

	Public Function SetDefaultAccount(sAccountName As String) As Boolean Implements IAccountCollection.SetDefaultAccount
		If Not ContainsAccount(sAccountName) Then Return False
		For Each a In moAccounts
			' Names are compared case-insensitively, and every account whose name does not match
			' has its flag cleared.
			a.DefaultAccount = String.Compare(a.AccountName, sAccountName, True) = 0
		Next
		Return True
	End Function

	Public Default Property Account(sAccountName As String) As IAccount Implements IAccountCollection.Account
		Get
			' Case-insensitive lookup, so "Paper" and "PAPER" find the same account. Returns
			' Nothing when no account matches.
			Return moAccounts.FirstOrDefault(Function(a) String.Compare(a.AccountName, sAccountName, True) = 0)
		End Get
		Set(value As IAccount)
			' Replacing removes and then adds, so the replacing account moves to the end of the
			' list.
			RemoveAccount(sAccountName)
			AddAccount(sAccountName, value)
		End Set
	End Property

	Public ReadOnly Property DefaultAccount As IAccount Implements IAccountCollection.DefaultAccount
		Get
			' Falls back to the first account when none is flagged. Returns Nothing only when the
			' collection is empty.
			Return If(moAccounts.FirstOrDefault(Function(a) a.DefaultAccount), moAccounts.FirstOrDefault())
		End Get
	End Property

	Public ReadOnly Property Accounts As List(Of IAccount) Implements IAccountCollection.Accounts
		Get
			' The returned list is a copy, so adding to it or removing from it leaves the
			' collection unchanged. The accounts in it are the collection's own objects.
			Return New List(Of IAccount)(moAccounts)
		End Get
	End Property

	Public ReadOnly Property NumAccounts As Integer Implements IAccountCollection.NumAccounts
		Get
			Return moAccounts.Count
		End Get
	End Property
End Class
