Imports System.Runtime.InteropServices

Namespace Interop

    ''' <summary>
    ''' The shell's auto-complete list: a source of strings that can be expanded at a folder.
    ''' </summary>
    <ComImport(), Guid("77A130B0-94FD-11D0-A544-00C04FD7D062"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IACList
        Sub Expand(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszExpand As String)
    End Interface

    ''' <summary>
    ''' The shell's auto-complete list with options, such as ACLO_FILESYSONLY (16).
    ''' </summary>
    <ComImport(), Guid("470141A0-5186-11D2-BBB6-0060977B464C"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IACList2
        Sub Expand(<MarshalAs(UnmanagedType.LPWStr)> ByVal pszExpand As String)
        Sub SetOptions(ByVal dwFlag As UInt32)
        Sub GetOptions(ByRef pdwFlag As UInt32)
    End Interface

    ''' <summary>
    ''' The shell's auto-complete object, attached to an edit window with a list of strings.
    ''' Its options are ACO_AUTOSUGGEST (1) and ACO_AUTOAPPEND (2).
    ''' </summary>
    <ComImport(), Guid("EAC04BC0-3791-11D2-BB95-0060977B464C"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IAutoComplete2
        Sub Init(ByVal hwndEdit As IntPtr, <MarshalAs(UnmanagedType.IUnknown)> ByVal punkACL As Object, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwszRegKeyPath As String, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwszQuickComplete As String)
        Sub Enable(ByVal fEnable As Boolean)
        Sub SetOptions(ByVal dwFlag As UInt32)
        Sub GetOptions(ByRef pdwFlag As UInt32)
    End Interface

End Namespace
