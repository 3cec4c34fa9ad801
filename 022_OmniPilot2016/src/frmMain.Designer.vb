Partial Class frmMain
    Inherits DrasaDex.frmBase

    Private WithEvents moTextEditorControl As Editor.TextEditorControl
    Private moOuterLoopNode As System.Windows.Forms.TreeNode
    Private masPaths() As String
    Private mbDirty As Boolean
    Private msFileName As String
    Private msCode As String
    Private msActiveFile As String
    Private moSingleApp As System.Threading.Mutex
    Private mdAfterSelect As DateTime
    Private masKeywords() As String
    Private Const WM_NULL As Integer = 0
    Private Const PM_REMOVE As Integer = 1
    Private Const WM_KEYDOWN As Integer = 256
    Private Const VK_SHIFT As Integer = 16
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents SplitterBottom As System.Windows.Forms.Splitter
    Friend WithEvents SplitterLeft As System.Windows.Forms.Splitter
    Friend WithEvents SplitterRight As System.Windows.Forms.Splitter
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents chkInsertParams As System.Windows.Forms.CheckBox
    Friend WithEvents mnuMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilePrint As System.Windows.Forms.MenuItem
    Friend WithEvents menuFileSeperator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditRedo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditGoTo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditComment As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditUncomment As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditIncreaseIndent As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDecreaseIndent As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBuild As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBuildCompile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpContents As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpIndex As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpSearch As System.Windows.Forms.MenuItem
    Friend WithEvents moUserControl As UserControlSynchronization
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuPopupNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupCompile As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdCompile As System.Windows.Forms.Button
    Friend WithEvents pnlTopLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlTopRight As System.Windows.Forms.Panel
    Friend WithEvents ctlFormulaBuildingBlocks1 As OTVBA2016.ctlFormulaBuildingBlocks
    Friend WithEvents mnuPopupSetActive As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSetActive As System.Windows.Forms.MenuItem
    Friend WithEvents pnlTopFill As System.Windows.Forms.Panel
    Friend WithEvents moImageList As System.Windows.Forms.ImageList
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabBuild As System.Windows.Forms.TabPage
    Friend WithEvents txtBuild As System.Windows.Forms.TextBox
    Friend WithEvents tabRuntime As System.Windows.Forms.TabPage
    Friend WithEvents txtRuntimeErrors As System.Windows.Forms.TextBox
    Friend WithEvents txtDebug As System.Windows.Forms.TextBox
    Friend WithEvents tabActions As System.Windows.Forms.TabPage
    Friend WithEvents mnuHelpSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents trmStatus As System.Windows.Forms.Timer
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOPLogNone As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOPLogCritical As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOPLogInformation As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOPLogVerbose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuScriptLogNone As System.Windows.Forms.MenuItem
    Friend WithEvents mnuScriptLogCritical As System.Windows.Forms.MenuItem
    Friend WithEvents mnuScriptLogInformation As System.Windows.Forms.MenuItem
    Friend WithEvents mnuScriptLogVerbose As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBuildSettings As System.Windows.Forms.MenuItem

    Private Declare Ansi Function IsDialogMessage Lib "user32" Alias "IsDialogMessageA" (ByVal hDlg As IntPtr, ByVal lpMsg As IntPtr) As Integer
    Private Declare Ansi Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Integer

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(My.Forms.frmMain)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
