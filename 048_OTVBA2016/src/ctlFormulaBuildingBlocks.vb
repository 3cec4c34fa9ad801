Imports System.Reflection

' The building-blocks toolbox: a category list and the blocks of the chosen category; a double-click (or the
' host's Insert button) hands the selected block's text to the host (InsertText).
Public Class ctlFormulaBuildingBlocks
    Inherits UserControl

    ''' <summary>
    ''' Raised only on a double-click while an entry is selected; the host then reads InsertText.
    ''' </summary>
    Public Event InsertSelectedBlock(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised after the list has been refilled, with the newly selected category.
    ''' </summary>
    Public Event CategoryChanged(ByVal sNewCategory As String)

    ''' <summary>
    ''' With DropDownList the user can only pick categories that blocks have added.
    ''' </summary>
    Private WithEvents cboCategory As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' The Fill list is added to Controls before the Top combo, so the combo is docked first and
    ''' the list takes the space beneath it.
    ''' </summary>
    Private WithEvents lstBlocks As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    ''' <summary>
    ''' This holds every block of every category; the list shows only those of the selected
    ''' category.
    ''' </summary>
    Private ReadOnly mcolBlocks As New List(Of CFormulaBuildingBlock)
    Private moMgr As CBuildingBlocksMgr
    Private msDB As String

    Public Property InsertCodeOnly As Boolean
    Public Property InsertLongNames As Boolean
    Public Property InsertParameters As Boolean
    Public Property UserType As Editor.Enums.UserType

    Public Sub New()
        Controls.Add(lstBlocks)
        Controls.Add(cboCategory)
        ' The manager keeps a reference back to this control so it can call AddBlock.
        moMgr = New CBuildingBlocksMgr(Me)
    End Sub

    Public Sub Initialize(ByVal sCategory As String, ByVal bInsertLongNames As Boolean, ByVal bInsertParameters As Boolean, ByVal sDB As String, ByVal bInsertCodeOnly As Boolean, ByVal bReserved1 As Boolean, ByVal bReserved2 As Boolean, ByVal bReserved3 As Boolean, ByVal nUserType As Editor.Enums.UserType)
        InsertLongNames = bInsertLongNames : InsertParameters = bInsertParameters : InsertCodeOnly = bInsertCodeOnly
        msDB = sDB : UserType = nUserType
        ' All blocks and categories are discarded, so blocks must be added again after each
        ' Initialize.
        mcolBlocks.Clear() : cboCategory.Items.Clear() : lstBlocks.Items.Clear()
        If sCategory <> "" Then SetCategory(sCategory)
    End Sub

    Public ReadOnly Property BuildingBlocksMgr As CBuildingBlocksMgr
        Get
            Return moMgr
        End Get
    End Property

    ''' <summary>
    ''' Each value of the SortedList is cast to CFormulaBuildingBlock, so a value of another type
    ''' throws InvalidCastException.
    ''' </summary>
    Public Sub AddBuildingBlocks(ByVal colBlocks As SortedList)
        For Each oBlock As CFormulaBuildingBlock In colBlocks.Values
            AddBlock(oBlock)
        Next
    End Sub

    Friend Sub AddBlock(ByVal oBlock As CFormulaBuildingBlock)
        mcolBlocks.Add(oBlock)
        ' Each category appears once in the combo, in the order it is first seen.
        If Not cboCategory.Items.Contains(oBlock.Category) Then cboCategory.Items.Add(oBlock.Category)
        ' The first block selects index 0, which raises SelectedIndexChanged and fills the list.
        ' Later blocks refill the list directly, so adding n blocks rebuilds it about n times.
        If cboCategory.SelectedIndex < 0 Then cboCategory.SelectedIndex = 0 Else FillBlocks()
    End Sub

    Public ReadOnly Property Category As String
        Get
            Return CStr(cboCategory.SelectedItem)
        End Get
    End Property

    Public Sub SetCategory(ByVal sCategory As String)
        ' An unknown name leaves the current selection as it is.
        If cboCategory.Items.Contains(sCategory) Then cboCategory.SelectedItem = sCategory
    End Sub

    ' Widens the list to its longest entry (bForce: even when it was wide enough).
    Public Sub CheckColumnSettings(ByVal bForce As Boolean)
        Dim nWidth As Integer = 0
        For Each o As Object In lstBlocks.Items
            ' Each entry's text is measured in the list's font.
            nWidth = Math.Max(nWidth, TextRenderer.MeasureText(o.ToString(), lstBlocks.Font).Width)
        Next
        ' Without bForce the extent only grows. For example, if the widest entry is 250 px and the
        ' extent is 300, it stays 300; with bForce it becomes 250.
        If bForce OrElse lstBlocks.HorizontalExtent < nWidth Then lstBlocks.HorizontalExtent = nWidth
        lstBlocks.HorizontalScrollbar = nWidth > lstBlocks.ClientSize.Width
    End Sub

    ' Keeps the insert options in the INI table of the settings database.
    Public Sub SaveSettings(ByVal sDB As String)
        ' Only InsertParameters and InsertLongNames are written, under the FormulaBuilder section;
        ' InsertCodeOnly is not.
        Using oIni As New OTUtility2016.CIni(sDB, "INI")
            oIni.SaveData("FormulaBuilder", "InsertParameters", InsertParameters)
            oIni.SaveData("FormulaBuilder", "InsertLongNames", InsertLongNames)
        End Using
    End Sub

    ' The text of the selected block as the insert options ask for it ("" when none is selected).
    Public ReadOnly Property InsertText As String
        Get
            ' TryCast plus ?. yields Nothing when no entry is selected.
            Dim oBlock As CFormulaBuildingBlock = TryCast(lstBlocks.SelectedItem, BlockItem)?.Block
            If oBlock Is Nothing Then Return ""
            Return oBlock.GetBlockText(InsertLongNames, InsertParameters, InsertCodeOnly, False)
        End Get
    End Property

    Private Sub FillBlocks()
        lstBlocks.Items.Clear()
        ' The category is compared case-sensitively, and entries are ordered by ShortName.
        For Each oBlock As CFormulaBuildingBlock In mcolBlocks.Where(Function(b) b.Category = Category).OrderBy(Function(b) b.ShortName)
            lstBlocks.Items.Add(New BlockItem(oBlock))
        Next
    End Sub

    Private Sub cboCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCategory.SelectedIndexChanged
        ' The list is refilled before the event, so handlers already see the new entries.
        FillBlocks()
        RaiseEvent CategoryChanged(Category)
    End Sub

    Private Sub lstBlocks_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstBlocks.DoubleClick
        ' A double-click with nothing selected raises nothing.
        If lstBlocks.SelectedItem IsNot Nothing Then RaiseEvent InsertSelectedBlock(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' This wrapper lets the ListBox show ShortName while still keeping the block for InsertText.
    ''' </summary>
    Private Class BlockItem
        Public ReadOnly Block As CFormulaBuildingBlock
        Public Sub New(ByVal oBlock As CFormulaBuildingBlock)
            Block = oBlock
        End Sub
        Public Overrides Function ToString() As String
            Return Block.ShortName
        End Function
    End Class

End Class

' Adds the language's own functions of a category (members marked COTLanguageFunctions/CProperty in the loaded
' assemblies) as blocks: "Namespace.Name(Arguments)".
Public Class CBuildingBlocksMgr

    Private ReadOnly moControl As ctlFormulaBuildingBlocks

    Friend Sub New(ByVal oControl As ctlFormulaBuildingBlocks)
        moControl = oControl
    End Sub

    Public Sub AddLanguageKeywords(ByVal sCategory As String)
        Dim colSeen As New HashSet(Of String)
        ' Dynamic assemblies are excluded, because GetExportedTypes is not supported on them.
        For Each oAsm As Assembly In AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) Not a.IsDynamic)
            Dim aTypes() As Type
            Try
                ' If an assembly's types cannot be listed, that whole assembly is skipped.
                aTypes = oAsm.GetExportedTypes()
            Catch ex As Exception
                Continue For
            End Try
            For Each t As Type In aTypes
                ' DeclaredOnly stops inherited members from being found again through each derived
                ' type.
                For Each m As MemberInfo In t.GetMembers(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    Dim oProp As Editor.CProperty = TryCast(Attribute.GetCustomAttribute(m, GetType(Editor.CProperty)), Editor.CProperty)
                    If oProp Is Nothing OrElse oProp.Category <> sCategory Then Continue For
                    ' For example, Namespace "Math", Name "Max" and Arguments "a, b" give
                    ' "Math.Max"; an empty Namespace leaves just "Max".
                    Dim sName As String = If(String.IsNullOrEmpty(oProp.Namespace), "", oProp.Namespace & ".") & oProp.Name
                    ' The key includes the argument text, so overloads with different arguments
                    ' each get a block while exact repeats are dropped.
                    If Not colSeen.Add(sName & "(" & oProp.Arguments & ")") Then Continue For
                    Dim sShort As String = sName & If(oProp.Arguments = "", "", "(" & oProp.Arguments & ")")
                    ' The block receives the category, the name with its arguments twice, and the
                    ' name with empty parentheses. For a member without arguments, all three texts
                    ' are the bare name.
                    moControl.AddBlock(New CFormulaBuildingBlock(sCategory, sShort, sName & If(oProp.Arguments = "", "", "(" & oProp.Arguments & ")"), sName & If(oProp.Arguments = "", "", "()")))
                Next
            Next
        Next
    End Sub

End Class
