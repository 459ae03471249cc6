''' <summary>
''' Represents a string source whose strings come from one of the shell's own auto-complete
''' lists.
''' </summary>
Public Interface ISystemStringSource
    '
    ''' <summary>
    ''' Gets the shell's list, or Nothing when it could not be created.
    ''' </summary>
    ReadOnly Property List() As Interop.IACList
    '
End Interface
'
