Imports QuabeTro.Windows.Forms.AutoComplete.Interop

''' <summary>
''' Represents a string source backed by the Windows history list.
''' </summary>
''' <remarks>
''' <para>
''' This class uses <see cref="ACLHistoryClass"/> class to retrieve the auto-complete suggestions
''' for this string source.
''' </para>
''' </remarks>
<System.ComponentModel.TypeConverter(GetType(Design.StringSourceConverter))> _
Public NotInheritable Class HistoryStringSource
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
    ''' Initializes a new instance of the <see cref="HistoryStringSource"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' A failure to create the history COM object is only traced, so the list is then
        ' Nothing and the instance can still be offered as a designer choice.
        Try
            _List = New ACLHistoryClass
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
        Return "History List"
    End Function
    '
#End Region
    '
End Class
'
