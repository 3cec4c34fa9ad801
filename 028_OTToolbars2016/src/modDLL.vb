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
    Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal wNewWord As Integer) As Integer
    Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer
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
