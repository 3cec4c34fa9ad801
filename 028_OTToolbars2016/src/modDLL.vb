Option Strict Off
Option Explicit On

Imports Microsoft.Win32
''' <summary>
''' Handles are declared as 32-bit Integers throughout.
''' </summary>
Public Module modDLL
    '
    ' Global declarations for DLLs
    '

    '***************************************
    ' Declarations assoc. with Windows API
    '***************************************
    '
    ' Get,SetWindowLong
    ' Managed forms of the three user32 calls (no Windows DLL is called): with GWW_HWNDPARENT,
    ' SetWindowLong makes the window hWnd owned by the form wNewWord and returns the previous
    ' owner; GetSystemMetrics answers from SystemInformation.
    Public Function SetWindowLong(ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal wNewWord As Integer) As Integer
        Dim oForm As Form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If oForm Is Nothing OrElse nIndex <> GWW_HWNDPARENT Then Return 0
        SetWindowLong = GetWindowLong(hWnd, nIndex)
        oForm.Owner = TryCast(Control.FromHandle(New IntPtr(wNewWord)), Form)
    End Function
    Public Function GetWindowLong(ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
        Dim oForm As Form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If oForm Is Nothing OrElse oForm.Owner Is Nothing OrElse nIndex <> GWW_HWNDPARENT Then Return 0
        Return oForm.Owner.Handle.ToInt32
    End Function
    Public Function GetSystemMetrics(ByVal nIndex As Integer) As Integer
        Select Case nIndex
            Case SM_CXVSCROLL : Return SystemInformation.VerticalScrollBarWidth
            Case SM_CYHSCROLL : Return SystemInformation.HorizontalScrollBarHeight
            Case SM_CYCAPTION : Return SystemInformation.CaptionHeight
            Case SM_CXBORDER : Return SystemInformation.BorderSize.Width
            Case SM_CYBORDER : Return SystemInformation.BorderSize.Height
            Case SM_CXDLGFRAME : Return SystemInformation.FixedFrameBorderSize.Width
            Case SM_CYDLGFRAME : Return SystemInformation.FixedFrameBorderSize.Height
            Case SM_CYMENU : Return SystemInformation.MenuHeight
            Case SM_CXFRAME : Return SystemInformation.FrameBorderSize.Width
            Case SM_CYFRAME : Return SystemInformation.FrameBorderSize.Height
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' With SetWindowLong this index sets a top-level window's owner, not a child parent. The
    ''' previous owner is returned.
    ''' </summary>
    Public Const GWW_HWNDPARENT = -8

    ''' <summary>
    ''' Indexes for GetSystemMetrics, which returns pixels for the current display settings.
    ''' </summary>
    Public Const SM_CXVSCROLL = 2           'width of standard vertical scroll bar
    Public Const SM_CYHSCROLL = 3           'height of standard horizontal scroll bar

    Public Const SM_CXDLGFRAME = 7          'thickness of dialog frame
    Public Const SM_CYDLGFRAME = 8          'thickness of dialog frame
    Public Const SM_CYCAPTION = 4           'height of caption
    ''' <summary>
    ''' Same value as SM_CYDLGFRAME, so both names query one metric.
    ''' </summary>
    Public Const SM_CYFIXEDFRAME = 8        'thickness of non-sizing border
    Public Const SM_CXBORDER = 5            'thickness of border
    Public Const SM_CYBORDER = 6            'thickness of border
    Public Const SM_CYMENU = 15             'height of menu bar
    Public Const SM_CXFRAME = 32            'thickness of sizing border
    Public Const SM_CYFRAME = 33            'thickness of sizing border

End Module
