' Stand-in for the user32 window functions the program calls through WIN32AP2 (EnumWindows,
' IsWindowVisible, GetWindowTextLength, GetWindowText, SetWindowPos); Windows DLLs are not used.
''' <summary>
''' Window helpers over the program's own open windows (Application.OpenForms): enumerate them,
''' read their titles and visibility, and move them. SWP_NOSIZE (1) and SWP_NOMOVE (2) are kept.
''' </summary>
Public Class WIN32AP2

    Public Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Integer

    Public Shared Function EnumWindows(ByVal callback As EnumWindowsProc, ByVal lParam As IntPtr) As Boolean
        Dim hWnds As New List(Of IntPtr)
        For Each f As Form In Application.OpenForms
            hWnds.Add(f.Handle)
        Next
        For Each h As IntPtr In hWnds
            If callback(h, lParam) = 0 Then Return True
        Next
        Return True
    End Function

    Public Shared Function IsWindowVisible(ByVal hWnd As IntPtr) As Boolean
        Dim c As Control = Control.FromHandle(hWnd)
        Return c IsNot Nothing AndAlso c.Visible
    End Function

    Public Shared Function GetWindowTextLength(ByVal hWnd As IntPtr) As Integer
        Dim c As Control = Control.FromHandle(hWnd)
        If c Is Nothing Then Return 0
        Return c.Text.Length
    End Function

    Public Shared Function GetWindowText(ByVal hWnd As IntPtr, ByVal text As System.Text.StringBuilder, ByVal maxCount As Integer) As Integer
        Dim c As Control = Control.FromHandle(hWnd)
        text.Length = 0
        If c Is Nothing OrElse maxCount <= 0 Then Return 0
        text.Append(Left(c.Text, maxCount - 1))
        Return text.Length
    End Function

    Public Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
        Dim c As Control = Control.FromHandle(hWnd)
        If c Is Nothing Then Return False
        If (uFlags And 2) = 0 Then c.Location = New Point(x, y)
        If (uFlags And 1) = 0 Then c.Size = New Size(cx, cy)
        Return True
    End Function

End Class
