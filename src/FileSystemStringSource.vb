Imports QuabeTro.Windows.Forms.AutoComplete.Interop

''' <summary>
''' Represents a string source backed by the file system. Use this class to provide auto-completion
''' support for file names.
''' </summary>
''' <remarks>
''' <para>This class uses <see cref="ACListISFClass"/> to obtain the auto-complete suggestions for
''' this string source.</para>
''' </remarks>
<System.ComponentModel.TypeConverter(GetType(Design.StringSourceConverter))> _
Public NotInheritable Class FileSystemStringSource
    Implements ISystemStringSource
    '
#Region "Member variables"
    '
    Private _List As IACList
    '
#End Region
    '
#Region "Initialize"
    '
    ''' <summary>
    ''' Initializes a new instance of the <see cref="FileSystemStringSource"/> class.
    ''' </summary>
    Public Sub New()
        ' If the COM object cannot be created, the error is only traced and the list stays
        ' Nothing, so the constructor never throws and the designer can still offer this
        ' source.
        Try
            _List = New ACListISFClass
            ' The options call is made only when the object also implements IACList2;
            ' otherwise its default behaviour is kept.
            If TypeOf _List Is IACList2 Then
                CType(_List, IACList2).SetOptions(16)
            End If
        Catch x As Exception
            If Switch.TraceError Then
                Trace.WriteLine(x.ToString, "AutoComplete")
            End If
        End Try
    End Sub
    '
#End Region
    '
#Region "Types"
    '
    Private ReadOnly Property ISystemStringSource_List() As Interop.IACList Implements ISystemStringSource.List
        Get
            Return _List
        End Get
    End Property
    '
#End Region
    '
#Region "Methods"
    '
    Public Overrides Function ToString() As String
        ' This text is what the designer drop-down list shows for this source.
        Return "File System"
    End Function
    '
#End Region
    '
End Class
'
