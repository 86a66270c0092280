''' <summary>
''' Finds top-level windows by title prefix and brings them forward. EnumWindows calls the lambda
''' once for each top-level window. The lambda reads up to 255 ANSI characters of the window's title
''' and the id of the process that owns it. Each window whose title starts with strTitle and whose
''' process is not exceptProcessId is shown with nCmdShow, made the foreground window, and counted
''' in nFound. The lambda always returns True, so enumeration never stops early, and a longer title
''' is compared only by its first 255 characters.
''' </summary>
Module WinInfo
    Private Delegate Function EnumWindowsProc(hWnd As IntPtr, lParam As IntPtr) As Boolean
    Private Declare Function EnumWindows Lib "user32" (lpEnumFunc As EnumWindowsProc, lParam As IntPtr) As Boolean
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (hWnd As IntPtr, lpString As Text.StringBuilder, nMaxCount As Integer) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "user32" (hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    Private Declare Function ShowWindow Lib "user32" (hWnd As IntPtr, nCmdShow As Integer) As Boolean
    Private Declare Function SetForegroundWindow Lib "user32" (hWnd As IntPtr) As Boolean

    ''' <summary>
    ''' Shows with nCmdShow and brings forward every top-level window whose title starts with
    ''' strTitle and whose process is not exceptProcessId; returns how many there were.
    ''' </summary>
    Public Function ShowForeground(strTitle As String, nCmdShow As Integer, exceptProcessId As Integer) As Integer
        Dim nFound As Integer = 0
        EnumWindows(Function(hWnd, lParam)
                        Dim strText As New Text.StringBuilder(256)
                        Dim processId As Integer
                        GetWindowText(hWnd, strText, strText.Capacity)
                        GetWindowThreadProcessId(hWnd, processId)
                        If strText.ToString().StartsWith(strTitle) AndAlso processId <> exceptProcessId Then
                            ShowWindow(hWnd, nCmdShow)
                            SetForegroundWindow(hWnd)
                            nFound += 1
                        End If
                        Return True
                    End Function, IntPtr.Zero)
        Return nFound
    End Function
End Module
