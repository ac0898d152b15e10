Module modApi
#Region " Declarations & Prototypes "
    Public TextBoxStrings As New ArrayList

    Public Delegate Function funcCallBackChild(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean

    Private Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As IntPtr
    Private Declare Function GetClassName Lib "user32.dll" Alias "GetClassNameA" (ByVal hwnd As IntPtr, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Function SendMessageTimeoutString Lib "user32.dll" Alias "SendMessageTimeoutA" (ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As String, ByVal fuFlags As Integer, ByVal uTimeout As Integer, ByVal lpdwResult As IntPtr) As IntPtr
    Friend Declare Function EnumChildWindows Lib "user32.dll" (hWndParent As IntPtr, funcCallBack As funcCallBackChild, ByVal lParam As IntPtr) As Boolean
#End Region

#Region " High-Level Wrappers "
    Public Sub ParseWindowControls(ByVal WindowTitle As String)
        Dim hWnd As IntPtr
        hWnd = FindWindow(Nothing, WindowTitle)
        ' The list is cleared first, so a failed lookup leaves it empty rather than holding the
        ' previous window's text.
        TextBoxStrings.Clear()
        If hWnd <> 0 Then
            Dim del As funcCallBackChild = AddressOf EnumChildWindowsProc
            EnumChildWindows(hWnd, del, IntPtr.Zero)
        Else
            MsgBox("Could not find window!", MsgBoxStyle.Exclamation, "Error")
        End If
    End Sub

    Private Function EnumChildWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
        Dim strClassName As String
        Dim classNameLength As Long
        strClassName = Space(256)
        classNameLength = GetClassName(hWnd, strClassName, Len(strClassName))
        ' GetClassName returns the number of characters copied, so trimming to that count drops
        ' the space padding before the exact class-name match.
        If Left(strClassName, classNameLength) = "WindowsForms10.EDIT.app.0.218f99c" Then
            TextBoxStrings.Add(GetText(hWnd))
        End If
        ' Returning True continues the enumeration through every child window.
        Return True
    End Function

    Public Function GetText(ByVal hwnd As IntPtr) As String
        Dim sBuffer As String
        sBuffer = Space(1024)
        Dim result As Long
        ' &HD is WM_GETTEXT. Flag 2 aborts if the target window is hung, and the 1000 ms timeout
        ' keeps a busy window from blocking this thread.
        result = SendMessageTimeoutString(hwnd, &HD, 1024, sBuffer, 2, 1000, 0)
        If result Then GetText = Left$(sBuffer, InStr(sBuffer, vbNullChar) - 1)
    End Function
#End Region

End Module
