' Holds two COM-visible classes. CForms opens an options dialog modally and keeps one shared
' dynamic-symbols window that it reuses across calls. CFLField holds one configured field's
' settings: field name, column, prefix, mode, class, font and color. It can be filled by
' Initialize or by Load, and Save writes it back under keys built from a row and column. Most
' members wrap their body in a Try whose When filter gathers native exception details into
' sNativeInfo before LogError records them. Option Strict Off lets Load assign LoadData results to
' enum, Boolean, Integer and Single fields without explicit conversions.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016


<ComClass("FBFB094C-5B40-4686-B0A5-BBBB9FD35785", "EE2F04DF-3979-4A2F-A37A-9BF3D20F2E40")> _
Public Class CForms

   ''' <summary>
   ''' Shared across every CForms instance. DisplayDynamicSymbols treats a non-Nothing value as an
   ''' existing window to bring forward instead of creating a second one. In this class it is reset
   ''' to Nothing only when Initialize fails.
   ''' </summary>
   Public Shared goDynamicSymbolsForm As frmDynamicScanSymbols

   ''' <summary>
   ''' bApply is set to True only when the dialog closes with OK; any other result sets it to False.
   ''' If an exception is thrown before the assignment, bApply keeps the value the caller passed in.
   ''' </summary>
   Public Sub DisplayOptions(ByRef bApply As Boolean)
      Dim oOptionsForm As frmOptions
      Dim sNativeInfo As String = String.Empty

      Try
         oOptionsForm = New frmOptions
         ' ShowDialog blocks until the user closes the dialog, so the result is known before the
         ' form is disposed.
         bApply = oOptionsForm.ShowDialog = System.Windows.Forms.DialogResult.OK
         oOptionsForm.Dispose() 'we do not show this form modeless, so dispose of it when we are done...

      Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
         ' The When filter runs before the stack unwinds, so GetExceptionPointers still refers to
         ' the current exception. FilterNativeException fills sNativeInfo, which is then appended
         ' to the logged stack trace. If the filter returns False, the exception is not caught
         ' here and propagates to the caller.
         DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try

   End Sub

   ''' <summary>
   ''' sScan is passed only to Initialize on a new window. When a window already exists it is
   ''' brought forward, and the new sScan is not applied to it.
   ''' </summary>
   Public Sub DisplayDynamicSymbols(ByVal sScan As String)
      Dim ex As Exception
      Dim sNativeInfo As String = String.Empty

      Try
         ' Restores the existing window if it was minimized and activates it, then returns without
         ' creating another one.
         If Not goDynamicSymbolsForm Is Nothing Then
            goDynamicSymbolsForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            goDynamicSymbolsForm.Activate()

            Exit Sub
         End If

         ' The shared field is assigned before Initialize, so it already points at the new form
         ' while initialization runs.
         goDynamicSymbolsForm = New frmDynamicScanSymbols

         ' Shows the busy cursor for the length of Initialize; Done is called on both the success
         ' and the failure path so the cursor is always restored.
         DrasaDex.modMain.goMouse.Busy()

         Try
            goDynamicSymbolsForm.Initialize(sScan)
            DrasaDex.modMain.goMouse.Done()
         Catch ex
            DrasaDex.modMain.goMouse.Done()
            ' Clearing the shared field means the next call builds a fresh form instead of
            ' activating one that failed to initialize.
            goDynamicSymbolsForm = Nothing

            ' Initialization errors are shown to the user and the method returns. They do not
            ' reach the outer logging handler.
            MessageBox.Show(ex.Message, TL("Dynamic Symbols Error"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Exit Sub
         End Try

         goDynamicSymbolsForm.TopLevel = True
         ' Passing the main window as owner shows the form modelessly while keeping it owned by
         ' that window, so the call returns immediately.
         goDynamicSymbolsForm.Show(goGlobals.DotNetMainWindow)

      Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
         DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
   End Sub

End Class

''' <summary>
''' The three GUIDs are the COM class, interface and event identifiers required by ComClass.
''' </summary>
<ComClass("8AA05FF0-EF88-4F71-AC13-C4E7449C76B3", "74ACA31C-02A2-4BE7-BD94-30672E45B5E8", "29A937BB-90A9-4F33-84DC-39252A2AC512")> _
Public Class CFLField
   ''' <summary>
   ''' Load falls back to enuAll when no stored mode exists.
   ''' </summary>
   Public Enum enuFieldMode
      enuEODOnly
      enuRTOnly
      enuAll
   End Enum

   Private msPrefix As String = ""
   Private msField As String = ""
   Private msColumn As String = ""
   ''' <summary>
   ''' Width is not set by Initialize and is not read or written by Load or Save. It lives only in
   ''' memory and changes only through the Width property.
   ''' </summary>
   Private mnWidth As Integer
   Private mbCustomFont As Boolean
   Private mfFontSize As Single
   Private mbFontBold As Boolean
   Private mbFontItalic As Boolean
   Private mbCustomColor As Boolean
   Private mnColor As Integer

   Private mnFieldMode As enuFieldMode
   Private msFieldClass As String

   ''' <summary>
   ''' Sets every stored setting except Width. Friend limits callers to this assembly.
   ''' </summary>
   Friend Sub Initialize( _
      ByVal sPrefix As String, _
      ByVal sField As String, _
      ByVal sColumn As String, _
      ByVal nFieldMode As enuFieldMode, _
      ByVal sFieldClass As String, _
      ByVal bCustomFont As Boolean, _
      ByVal fFontSize As Single, _
      ByVal bFontBold As Boolean, _
      ByVal bFontItalic As Boolean, _
      ByVal bCustomColor As Boolean, _
      ByVal nColor As Integer _
      )

      msPrefix = sPrefix
      msField = sField
      msColumn = sColumn
      mnFieldMode = nFieldMode
      msFieldClass = sFieldClass
      mbCustomFont = bCustomFont
      mfFontSize = fFontSize
      mbFontBold = bFontBold
      mbFontItalic = bFontItalic
      mbCustomColor = bCustomColor
      mnColor = nColor

   End Sub

   ''' <summary>
   ''' The section is "DynamicFL", or "DynamicFLEasy" when bEasy is True, and each key is
   ''' row_col_Name. For example, row 2, column 3 with bEasy True reads section DynamicFLEasy, key
   ''' "2_3_Field". Missing keys give empty strings, enuAll, False, a color of 0 and a font size of
   ''' 8. There is no Try here, so errors from LoadData reach the caller.
   ''' </summary>
   Friend Sub Load(ByVal oIni As CIni, ByVal nKeyRow As Integer, ByVal nKeyCol As Integer, ByVal bEasy As Boolean)

      msField = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_Field", "")
      msColumn = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_Column", "")
      msPrefix = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_Prefix", "")
      mnFieldMode = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FieldMode", enuFieldMode.enuAll)
      msFieldClass = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FieldClass", "")
      mbCustomColor = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_CustomColor", False)
      mnColor = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_Color", 0)
      mbCustomFont = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_CustomFont", False)
      mfFontSize = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FontSize", 8)
      mbFontBold = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FontBold", False)
      mbFontItalic = oIni.LoadData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FontItalic", False)

   End Sub

   ''' <summary>
   ''' Writes the same section and key names that Load reads, so renaming a key in one method
   ''' without the other breaks the round trip. Width is not saved.
   ''' </summary>
   Public Sub Save(ByVal oIni As CIni, ByVal nKeyRow As Integer, ByVal nKeyCol As Integer, ByVal bEasy As Boolean)
      Dim sNativeInfo As String = String.Empty

      Try
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_Field", msField)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_Column", msColumn)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_Prefix", msPrefix)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FieldMode", mnFieldMode)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FieldClass", msFieldClass)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_CustomColor", mbCustomColor)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_Color", mnColor)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_CustomFont", mbCustomFont)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FontSize", mfFontSize)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FontBold", mbFontBold)
         oIni.SaveData("DynamicFL" & TIIf(bEasy, "Easy", ""), nKeyRow & "_" & nKeyCol & "_FontItalic", mbFontItalic)

      Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
         DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
   End Sub

   ''' <summary>
   ''' The getters share one pattern: return the backing field inside the logging Try. The setters
   ''' assign directly with no Try.
   ''' </summary>
   Public Property Prefix() As String
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            Prefix = msPrefix

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As String)
         msPrefix = Value
      End Set
   End Property

   ''' <summary>
   ''' The getter rewrites three industry field names according to the profile mode; every other
   ''' name is returned unchanged. The setter stores the value as given, and Save writes the stored
   ''' name, not the rewritten one.
   ''' </summary>
   Public Property Field() As String
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            ' StrComp with Text compares without regard to case. With an EOD profile, "indsector"
            ' returns "MGSECT". With any other mode, or when goProfile is Nothing, it returns the
            ' literal "IndSector", so the result's casing can differ from the stored value.
            If StrComp(msField, "IndSector", CompareMethod.Text) = 0 Then 'temp-sb-30259
               Field = OTUtility2016.modUtility.TIIf(Not goProfile Is Nothing AndAlso goProfile.ProfileMode = enuProfileMode.enuEOD, "MGSECT", "IndSector") 'sb-30259
               ' Exit Property has the same effect as the other branches, which fall through to
               ' the end of the Get.
               Exit Property

            ElseIf StrComp(msField, "IndGroup", CompareMethod.Text) = 0 Then 'temp-sb-31858
               ' Same rule as IndSector: "MG_IG2" with an EOD profile, otherwise the literal
               ' "IndGroup".
               Field = OTUtility2016.modUtility.TIIf(Not goProfile Is Nothing AndAlso goProfile.ProfileMode = enuProfileMode.enuEOD, "MG_IG2", "IndGroup") 'sb-31858

            ElseIf StrComp(msField, "IndSubGroup", CompareMethod.Text) = 0 Then 'sb-31858
               ' "MG_IG3" with an EOD profile, otherwise the literal "IndSubGroup".
               Field = OTUtility2016.modUtility.TIIf(Not goProfile Is Nothing AndAlso goProfile.ProfileMode = enuProfileMode.enuEOD, "MG_IG3", "IndSubGroup") 'sb-31858
            Else
               Field = msField
            End If

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As String)
         msField = Value
      End Set
   End Property

   Public Property Column() As String
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            Column = msColumn

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As String)
         msColumn = Value
      End Set
   End Property

   Public Property FieldMode() As enuFieldMode
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            FieldMode = mnFieldMode

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As enuFieldMode)
         mnFieldMode = Value
      End Set
   End Property

   Public Property FieldClass() As String
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            FieldClass = msFieldClass

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As String)
         msFieldClass = Value
      End Set
   End Property

   ''' <summary>
   ''' Returns True when the field name is "sig" in any casing or when the field class is exactly
   ''' "S" or "T". The class comparison uses the default = operator, which is case-sensitive unless
   ''' Option Compare Text is in effect, so with the default "s" does not match. It reads msField
   ''' and msFieldClass directly, not the rewritten Field value.
   ''' </summary>
   Public Function IsSignal() As Boolean
      Dim sNativeInfo As String = String.Empty

      Try
         IsSignal = (msField.ToLower() = "sig") OrElse (msFieldClass = "S") OrElse (msFieldClass = "T")

      Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
         DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try
   End Function

   ''' <summary>
   ''' Held only in memory; see mnWidth.
   ''' </summary>
   Public Property Width() As Integer
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            Width = mnWidth

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As Integer)
         mnWidth = Value
      End Set
   End Property

   Public Property CustomFont() As Boolean
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            CustomFont = mbCustomFont

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As Boolean)
         mbCustomFont = Value
      End Set
   End Property
   ''' <summary>
   ''' Load supplies 8 when no size is stored.
   ''' </summary>
   Public Property FontSize() As Single
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            FontSize = mfFontSize

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As Single)
         mfFontSize = Value
      End Set
   End Property
   Public Property FontBold() As Boolean
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            FontBold = mbFontBold

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As Boolean)
         mbFontBold = Value
      End Set
   End Property
   Public Property FontItalic() As Boolean
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            FontItalic = mbFontItalic

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As Boolean)
         mbFontItalic = Value
      End Set
   End Property
   Public Property CustomColor() As Boolean
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            CustomColor = mbCustomColor

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As Boolean)
         mbCustomColor = Value
      End Set
   End Property
   ''' <summary>
   ''' Stored as a plain Integer under the _Color key. Load defaults it to 0 and CustomColor to
   ''' False.
   ''' </summary>
   Public Property Color() As Integer
      Get
         Dim sNativeInfo As String = String.Empty

         Try
            Color = mnColor

         Catch oException As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
         End Try
      End Get
      Set(ByVal Value As Integer)
         mnColor = Value
      End Set
   End Property
End Class
