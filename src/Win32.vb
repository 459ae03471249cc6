' Wraps the user32 and shlwapi calls used to turn on shell auto-completion and to find the Edit
' child window inside a given window. Option Compare Text makes the class name test
' case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices

Friend NotInheritable Class Win32

    Private Const GW_CHILD As Integer = 5
    Private Const GW_HWNDNEXT As Integer = 2

    <DllImport("shlwapi", ExactSpelling:=True, SetLastError:=True)> _
    Public Shared Function SHAutoComplete(ByVal hwnd As IntPtr, ByVal flags As Integer) As Integer
    End Function

    <DllImport("user32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function GetClassName(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef buffer As String, ByVal bufSize As Integer) As Integer
    End Function

    <DllImport("user32", ExactSpelling:=True, SetLastError:=True)> _
    Private Shared Function GetWindow(ByVal hwnd As IntPtr, ByVal flags As Integer) As IntPtr
    End Function

    <DllImport("user32", ExactSpelling:=True, SetLastError:=True)> _
    Private Shared Function IsWindow(ByVal hwnd As IntPtr) As Integer
    End Function

    Public Shared Function GetWndClass(ByVal hwnd As IntPtr) As String
        Dim len As Integer
        Dim s As String = New String(" "c, 255)
        len = GetClassName(hwnd, s, s.Length)
        ' GetClassName returns the number of characters copied, or 0 on failure, so a failed call
        ' yields an empty string.
        Return s.Substring(0, len)
    End Function

    Public Shared Function GetEditCtlHwnd(ByVal hwnd As IntPtr) As IntPtr
        Dim ptr As IntPtr = GetWindow(hwnd, GW_CHILD)
        ' Walks the child windows in order. When GetWindow runs out, it returns IntPtr.Zero and
        ' IsWindow fails, so that zero handle is returned to mean there is no Edit child.
        While IsWindow(ptr) <> 0
            If GetWndClass(ptr) = "Edit" Then
                Exit While
            End If
            ptr = GetWindow(ptr, GW_HWNDNEXT)
        End While
        Return ptr
    End Function

    ''' <summary>
    ''' Private, so the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

End Class
