' Keeps plot templates in a keyed collection built on CNSCollection. Each Add overload ends in a
' base Add whose key comes from GenerateKey: stops, patterns and trade plans get fixed keys, and
' every other type gets a key numbered from mnPlotIDCounter. Dispose disposes each template's
' plottable, empties the collection and restarts the numbering, and Clear leads to the same path.
' Every member catches an exception only when FilterNativeException returns True, then logs it
' with sRetVal appended to the stack text; any other exception propagates.
Option Explicit On

Imports DrasaDex
Imports OTUtility2016

''' ---------------------------------------------------------------------------------------
''' Class	: CPlotTemplateCollectionCore
''' 
''' <summary>
''' Do NOT make CPlotTemplateCollection a CDispatchable object!
''' </summary>
''' ---------------------------------------------------------------------------------------
<ComClass("D055ABAF-DBB4-4583-95CA-45261BD17AE1", "92DE1DD2-1592-49D0-B807-E2EBF17D08FF")>
Public Class CPlotTemplateCollectionCore
	Inherits CNSCollection
	Implements IDisposable

	''' <summary>
	''' Advances only when a key is numbered, so fixed-key templates leave gaps in no sequence.
	''' Dispose resets it to 0, so the next numbered key after a clear starts again at 0000001.
	''' </summary>
	Private mnPlotIDCounter As Integer

	''' <summary>
	''' A fixed key from GetKey takes priority, so the counter is not touched for the three
	''' fixed-key types.
	''' </summary>
	Private Function GenerateKey(ByVal nPlotType As enuPlotType, ByVal oPlottable As INSPlottable) As String
 
		Dim sKey As String
		
		sKey = GetKey(nPlotType)
		
		' GetKey returns Nothing for any other type. It also returns Nothing if it logs a caught
		' exception, because the function then ends without a Return, so that case gets a numbered
		' key too.
		If sKey Is Nothing Then
			mnPlotIDCounter += 1
			' Example: with the counter at 11 and a plottable named "RSI", this gives
			' "0000012_RSI". The padding keeps the prefix seven digits wide up to 9999999. A
			' null oPlottable leaves the part after the underscore empty.
			sKey = mnPlotIDCounter.ToString("0000000") & "_" & If(oPlottable Is Nothing, String.Empty, oPlottable.Name)
		End If
		
		Return sKey
		
	End Function
	
	''' <summary>
	''' Shadows the base GetKey. Only three plot types map to a key; the result is the same on every
	''' call, so these types share one key per collection.
	''' </summary>
	Public Shadows Function GetKey(ByVal nPlotType As enuPlotType) As String
		
		Dim sRetVal As String = String.Empty
		
		Try
			Select Case nPlotType
				Case enuPlotType.enuPlotTypeStops
					Return "_DrawStops"
				Case enuPlotType.enuPlotTypePatterns
					Return "_DrawPatterns"
				Case enuPlotType.enuPlotTypeTradePlans
					Return "_DrawTradePlan"
				Case Else
					Return Nothing
			End Select
		Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
			LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
		End Try
		
	End Function
	
	''' <summary>
	''' The four- and five-argument overloads both build a template and pass it here, so they are
	''' keyed by the template's own Type and Plottable.
	''' </summary>
	Public Shadows Sub Add(ByVal oPlotTemplate As CPlotTemplate)
		
		Dim sRetVal As String = String.Empty
		
		Try
			MyBase.Add(GenerateKey(oPlotTemplate.Type, oPlotTemplate.Plottable), oPlotTemplate)
		Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
			LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Passes no plottable, so types other than the three fixed-key types get a numbered key
	''' with no name after the underscore.
	''' </summary>
	Public Shadows Sub Add(ByVal nPlotType As enuPlotType)
		
		Dim sRetVal As String = String.Empty
		Dim oPlotTemplate As CPlotTemplate
		
		Try
			oPlotTemplate = New CPlotTemplate(nPlotType)
			' Calls the base Add directly rather than going through Add(CPlotTemplate), passing
			' Nothing as the plottable when building the key.
			MyBase.Add(GenerateKey(nPlotType, Nothing), oPlotTemplate)
		Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
			LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
		End Try
		
	End Sub
	
	Public Shadows Sub Add(ByVal nPlotArea As enuPCDChartZone, ByVal nType As enuPlotType, ByVal oPlottable As INSPlottable, ByVal sProgId As String)
		
		Dim sRetVal As String = String.Empty
		
		Try
			' This call has its own handler, so an exception it logs does not reach the Catch
			' below.
			Add(New CPlotTemplate(nPlotArea, nType, oPlottable, sProgId))
		Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
			LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
		End Try
		
	End Sub
	
	Public Shadows Sub Add(ByVal nPlotArea As enuPCDChartZone, _
						  ByVal nType As enuPlotType, _
						  ByVal oPlottable As INSPlottable, _
						  ByVal sProgId As String, _
						  ByVal nSubProgId As Integer)
		
		Dim sRetVal As String = String.Empty
		
		Try
			Add(New CPlotTemplate(nPlotArea, nType, oPlottable, sProgId, nSubProgId))
		Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
			LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Shadows the base Dispose while implementing IDisposable.Dispose, so a call through the
	''' IDisposable interface runs this version.
	''' </summary>
	Public Shadows Sub Dispose() Implements IDisposable.Dispose
		
		Dim sRetVal As String = String.Empty
		Dim oPlotTemplate As CPlotTemplate
		
		Try
			
			' Plottables are disposed while the templates are still reachable through Values;
			' clearing first would leave nothing to loop over. Each value is cast to
			' CPlotTemplate.
			For Each oPlotTemplate In Values
				 
				If (Not oPlotTemplate.Plottable Is Nothing) Then
					oPlotTemplate.Plottable.Dispose()
				End If
				
			Next
			
			' Calls the base Clear because the overridden Clear calls Dispose, and calling it from
			' here would recurse.
			MyBase.Clear()
			
			mnPlotIDCounter = 0
			
		Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
			LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Clearing goes through Dispose, so it also disposes plottables and resets the key numbering.
	''' </summary>
	Public Overrides Sub Clear()
		
		Dim sRetVal As String = String.Empty
		
		Try
			Dispose()
		Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
			LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Looks up by position. If an exception is caught and logged, the getter ends without a Return
	''' and yields Nothing.
	''' </summary>
	Public Shadows ReadOnly Property Item(ByVal nInteger As Integer) As CPlotTemplate
		Get
			
			Dim sRetVal As String = String.Empty
			
			Try
				Return CType(MyBase.Item(nInteger), CPlotTemplate)
			Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
				LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
			End Try
			
		End Get
	End Property
	
	''' <summary>
	''' Looks up by key, such as "_DrawStops" or a numbered key like "0000012_RSI". It yields
	''' Nothing after a logged exception.
	''' </summary>
	Public Shadows ReadOnly Property Item(ByVal sKey As String) As CPlotTemplate
		Get
			
			Dim sRetVal As String = String.Empty
			
			Try
				Return CType(MyBase.Item(sKey), CPlotTemplate)
			Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
				LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
			End Try
			
		End Get
	End Property
	
	Public Shadows ReadOnly Property Count() As Integer
		Get
			
			Dim sRetVal As String = String.Empty
			
			Try
				' The result is assigned to the property name, so it stays 0 if the base call
				' throws and the exception is logged.
				Count = MyBase.Count()
			Catch Exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sRetVal)
				LogError(Exception, Err.Number, Err.Description, Exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sRetVal, False)
			End Try
			
		End Get
	End Property
	
End Class
