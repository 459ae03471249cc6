Imports System.Runtime.InteropServices

Namespace Interop

    ''' <summary>
    ''' The shell's auto-complete object (IAutoComplete2).
    ''' </summary>
    <ComImport(), Guid("00BB2763-6A77-11D0-A535-00C04FD7D062")> _
    Public Class AutoCompleteClass
    End Class

    ''' <summary>
    ''' The shell's list of file system names (IACList2).
    ''' </summary>
    <ComImport(), Guid("03C036F1-A186-11D0-824A-00AA005B4383")> _
    Public Class ACListISFClass
    End Class

    ''' <summary>
    ''' The shell's history list (IACList).
    ''' </summary>
    <ComImport(), Guid("00BB2764-6A77-11D0-A535-00C04FD7D062")> _
    Public Class ACLHistoryClass
    End Class

    ''' <summary>
    ''' The shell's list of most-recently used files (IACList).
    ''' </summary>
    <ComImport(), Guid("6756A641-DE71-11D0-831B-00AA005B4383")> _
    Public Class ACLMRUClass
    End Class

End Namespace
