Imports QuabeTro.Windows.Forms.AutoComplete.Interop

''' <summary>
''' Represents a string source backed by the most-recently used files.
''' </summary>
''' <remarks>
''' <para>
''' This class uses <see cref="ACLMRUClass"/> to get auto-complete suggestions
''' for this string source.
''' </para>
''' </remarks>
<System.ComponentModel.TypeConverter(GetType(Design.StringSourceConverter))> _
Public NotInheritable Class MostRecentlyUsedStringSource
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
    ''' Initializes a new instance of the <see cref="MostRecentlyUsedStringSource"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' A failure to create the MRU COM object is only traced, so the list stays Nothing and
        ' the instance can still be offered as a designer choice.
        Try
            _List = New ACLMRUClass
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
        ' This text is shown as the item text in the designer drop-down list.
        Return "MRU Files"
    End Function
    '
#End Region
    '
End Class
'
