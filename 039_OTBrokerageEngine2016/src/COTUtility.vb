Imports DrasaDex

' The notify objects of the program, handed by the engine to its managers and clients (CTesting.Initialize).
Public Class COTUtility
	Implements IOTUtility

	Public ReadOnly SignalWatch As IOTSignalWatch
	Public ReadOnly AlertNotify As IAlertNotify
	Public ReadOnly OrderNotify As IOrderEventsNotify
	Public ReadOnly OrderNotificationNotify As IOrderNotificationEventsNotify
	Public ReadOnly CustNum As Integer
	Private ReadOnly moOther() As Object

	Public Sub New(oSignalWatch As IOTSignalWatch, oAlertNotify As IAlertNotify, o3 As Object, oOrderNotify As IOrderEventsNotify, o5 As Object, oOrderNotificationNotify As IOrderNotificationEventsNotify, o7 As Object, o8 As Object, nCustNum As Integer)
		SignalWatch = oSignalWatch : AlertNotify = oAlertNotify : OrderNotify = oOrderNotify : OrderNotificationNotify = oOrderNotificationNotify : CustNum = nCustNum
		moOther = {o3, o5, o7, o8}
	End Sub
End Class
