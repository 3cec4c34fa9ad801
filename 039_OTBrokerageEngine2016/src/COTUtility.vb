Imports DrasaDex

' The notify objects of the program, handed by the engine to its managers and clients (CTesting.Initialize).
Public Class COTUtility
	Implements IOTUtility

	Public ReadOnly SignalWatch As IOTSignalWatch
	Public ReadOnly AlertNotify As IAlertNotify
	Public ReadOnly OrderNotify As IOrderEventsNotify
	Public ReadOnly OrderNotificationNotify As IOrderNotificationEventsNotify
	Public ReadOnly CustNum As Integer
	''' <summary>
	''' Holds the four untyped constructor arguments in the order fulcrum notify, position notify,
	''' broker notify, DP manager; they are kept only as plain Objects.
	''' </summary>
	Private ReadOnly moOther() As Object

	Public Sub New(oSignalWatch As IOTSignalWatch, oAlertNotify As IAlertNotify, oFulcrumNotify As Object, oOrderNotify As IOrderEventsNotify, oPositionNotify As Object, oOrderNotificationNotify As IOrderNotificationEventsNotify, oBrokerNotify As Object, oDPManager As Object, nCustNum As Integer)
		' The typed notify objects and the customer number are stored exactly as passed, with no
		' check for Nothing, and cannot change after construction.
		SignalWatch = oSignalWatch : AlertNotify = oAlertNotify : OrderNotify = oOrderNotify : OrderNotificationNotify = oOrderNotificationNotify : CustNum = nCustNum
		moOther = {oFulcrumNotify, oPositionNotify, oBrokerNotify, oDPManager}
	End Sub
End Class
