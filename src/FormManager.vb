Imports System.ComponentModel
Imports System.Collections

''' <summary>
''' Gives the TextBox and ComboBox controls of a form auto-completion. Each control gets an
''' <c>AutoComplete</c> property whose <see cref="ControlManager"/> picks the control's string
''' source.
''' </summary>
''' <remarks>
''' <para>When the control's handle is created, the shell's auto-complete is attached to its edit
''' window; when the control is validated, its text is added to an <see cref="IStringSource"/>
''' and saved, so that it is offered next time.</para>
''' </remarks>
<ProvideProperty("AutoComplete", GetType(Control)), _
 Designer(GetType(Design.FormManagerDesigner))> _
Public NotInheritable Class FormManager
    Inherits Component
    Implements IExtenderProvider
    '
#Region "Member variables"
    '
    Private Const ACO_AUTOSUGGEST As UInt32 = 1
    Private Const ACO_AUTOAPPEND As UInt32 = 2
    ''' <summary>
    ''' The control managers, keyed by their control.
    ''' </summary>
    Private _Managers As New Hashtable
    '
#End Region
    '
#Region "Initialize"
    '
    ''' <summary>
    ''' Initializes a new instance of the <see cref="FormManager"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="FormManager"/> class in a container.
    ''' </summary>
    Public Sub New(ByVal container As IContainer)
        MyBase.New()
        container.Add(Me)
    End Sub
    '
#End Region
    '
#Region "Types"
    '
    ''' <summary>
    ''' Holds the auto-complete settings of one control.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))> _
    Public Class ControlManager
        '
        Private _Control As Control
        Private _Namespace As String = String.Empty
        Private _StringSource As Object = New RegistryStringSource

        Friend Sub New(ByVal control As Control)
            MyBase.New()
            _Control = control
            AddHandler control.HandleCreated, AddressOf OnHandleCreated
            AddHandler control.Validated, AddressOf OnValidated
        End Sub

        ''' <summary>
        ''' Gets or sets the name of the control's suggestion group; a registry string source
        ''' keeps its strings under a subkey of this name.
        ''' </summary>
        Public Property [Namespace]() As String
            Get
                Return _Namespace
            End Get
            Set(ByVal value As String)
                _Namespace = value
                ' Setting the source again moves a registry source to the new namespace.
                Me.StringSource = _StringSource
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets where the control's suggestions come from: an <see cref="IStringSource"/>
        ''' or an <see cref="ISystemStringSource"/>.
        ''' </summary>
        <Editor(GetType(Design.StringSourceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property StringSource() As Object
            Get
                Return _StringSource
            End Get
            Set(ByVal value As Object)
                ' A registry source is kept under the manager's namespace.
                If TypeOf value Is RegistryStringSource Then
                    value = New RegistryStringSource(_Namespace)
                End If
                _StringSource = value
            End Set
        End Property

        Private Sub OnHandleCreated(ByVal sender As Object, ByVal e As EventArgs)
            If _Control.Site IsNot Nothing AndAlso _Control.Site.DesignMode Then
                Return
            End If
            Try
                Dim list As Object = Nothing
                If TypeOf _StringSource Is ISystemStringSource Then
                    list = CType(_StringSource, ISystemStringSource).List
                ElseIf TypeOf _StringSource Is IStringSource Then
                    CType(_StringSource, IStringSource).Load()
                    list = New StringSourceACListAdapter(CType(_StringSource, IStringSource))
                End If
                If list Is Nothing Then
                    Return
                End If
                ' A ComboBox's text is edited in a child window of its own.
                Dim edit As IntPtr = _Control.Handle
                If TypeOf _Control Is ComboBox Then
                    edit = Win32.GetEditCtlHwnd(edit)
                End If
                Dim autoComplete As Interop.IAutoComplete2 = CType(New Interop.AutoCompleteClass, Interop.IAutoComplete2)
                autoComplete.Init(edit, list, Nothing, Nothing)
                autoComplete.SetOptions(ACO_AUTOSUGGEST Or ACO_AUTOAPPEND)
            Catch x As Exception
                If Switch.TraceError Then
                    Trace.WriteLine(x.ToString, "AutoComplete")
                End If
            End Try
        End Sub

        Private Sub OnValidated(ByVal sender As Object, ByVal e As EventArgs)
            If TypeOf _StringSource Is IStringSource Then
                Try
                    CType(_StringSource, IStringSource).AddString(_Control.Text)
                    CType(_StringSource, IStringSource).Save()
                Catch x As Exception
                    If Switch.TraceError Then
                        Trace.WriteLine(x.ToString, "AutoComplete")
                    End If
                End Try
            End If
        End Sub
        '
    End Class
    '
#End Region
    '
#Region "Methods"
    '
    ''' <summary>
    ''' TextBox and ComboBox controls get the AutoComplete property.
    ''' </summary>
    Public Function CanExtend(ByVal extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
        Return TypeOf extendee Is TextBox OrElse TypeOf extendee Is ComboBox
    End Function

    ''' <summary>
    ''' Gets the auto-complete settings of a control.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Behavior")> _
    Public Function GetAutoComplete(ByVal control As Control) As ControlManager
        Return LookupControlManager(control)
    End Function

    ''' <summary>
    ''' Returns the component's control manager, made on the first call, or Nothing when the
    ''' component cannot be extended.
    ''' </summary>
    Public Function LookupControlManager(ByVal component As Object) As ControlManager
        If Not CanExtend(component) Then
            Return Nothing
        End If
        Dim manager As ControlManager = CType(_Managers(component), ControlManager)
        If manager Is Nothing Then
            manager = New ControlManager(CType(component, Control))
            _Managers.Add(component, manager)
        End If
        Return manager
    End Function

    ''' <summary>
    ''' Returns the control managers whose string source is an instance of the given type.
    ''' </summary>
    Public Function GetControlManagersWithStringSourceType(ByVal type As Type) As ControlManager()
        Dim managers As New ArrayList
        Dim manager As ControlManager
        For Each manager In _Managers.Values
            If type.IsInstanceOfType(manager.StringSource) Then
                managers.Add(manager)
            End If
        Next
        Return CType(managers.ToArray(GetType(ControlManager)), ControlManager())
    End Function
    '
#End Region
    '
End Class
'
