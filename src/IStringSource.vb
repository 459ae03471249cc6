''' <summary>
''' Represents a list of auto-complete strings that this library keeps itself, such as
''' <see cref="RegistryStringSource"/>.
''' </summary>
''' <remarks>
''' <para>Changes made with <see cref="AddString"/> and <see cref="RemoveString"/> are kept until
''' <see cref="Save"/> writes them; <see cref="Load"/> reads the stored strings again.</para>
''' </remarks>
Public Interface IStringSource
    '
    Sub Load()
    Sub Save()
    Sub AddString(ByVal s As String)
    Sub RemoveString(ByVal s As String)
    ReadOnly Property Item(ByVal i As Integer) As String
    ReadOnly Property Count() As Integer
    '
End Interface
'
