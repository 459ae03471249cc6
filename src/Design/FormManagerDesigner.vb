' Provides design-time behaviour for a FormManager component. Initialize subscribes to the
' designer's component-change events: a second FormManager is blocked, and each newly added
' component with a control manager gets its Namespace set to its site name. When the component is
' newly dropped rather than loaded, a 250 ms timer defers a prompt that offers the strings dialog
' only if no string source yet holds strings. Dispose removes the event handlers. Text comparison
' mode makes the user-setting check below case-insensitive.
Option Compare Text
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms

Namespace Design
Public NotInheritable Class FormManagerDesigner
    Inherits ComponentDesigner

    ''' <summary>
    ''' Kept so Dispose can unsubscribe the same handlers that Initialize attached.
    ''' </summary>
    Private _ChangeService As IComponentChangeService
    ''' <summary>
    ''' Both names stay empty until LoadRootComponentNames runs, so readers such as the prompt
    ''' dialog must come after that call.
    ''' </summary>
    Private _RootComponentName As String = ""
    Private _RootComponentFullName As String = ""


    ' key name to save "show it at design time" into XML as user preference
    Private Const ShowPromptKeyName As String = "ShowManageStringsPrompt"


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns an empty collection instead of Nothing when the host, container or component list is
    ''' missing, so callers can loop without null checks.
    ''' </summary>
    Friend Function GetComponents() As ComponentCollection
        Dim vHost As IDesignerHost = GetService(GetType(IDesignerHost))
        If (vHost Is Nothing) OrElse (vHost.Container Is Nothing) OrElse (vHost.Container.Components Is Nothing) Then
            Return New ComponentCollection(New IComponent() {})
        Else
            Return vHost.Container.Components
        End If
    End Function

    Friend ReadOnly Property RootComponentName() As String
        Get
            Return _RootComponentName
        End Get
    End Property
    Friend ReadOnly Property RootComponentFullName() As String
        Get
            Return _RootComponentFullName
        End Get
    End Property

    Public Overloads Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
        MyBase.Initialize(component)
        Me._ChangeService = CType(Me.GetService(GetType(IComponentChangeService)), IComponentChangeService)
        If Me._ChangeService IsNot Nothing Then
            ' watch for component adding to prevent more than one instance of manager in a form
            AddHandler Me._ChangeService.ComponentAdding, AddressOf OnComponentAdding

            ' watch for component added so we can initialize the Namespace
            AddHandler Me._ChangeService.ComponentAdded, AddressOf OnComponentAdded
        End If

        ' While the host is loading an existing form, only the names are read and no prompt
        ' appears. Otherwise the component was just added, and the prompt is delayed so it shows
        ' after the add completes. The default "yes" means a user with no saved setting sees it.
        If Me.IsLoading Then
            Me.LoadRootComponentNames()
        Else
            If Common.GetUserSetting(ShowPromptKeyName, "yes") = "yes" Then
                ' A Windows Forms timer raises Tick on the UI thread, so the dialog can be shown
                ' from the handler.
                Dim vTimer As New Timer()
                vTimer.Interval = 250
                AddHandler vTimer.Tick, AddressOf OnPromptTimerTick
                vTimer.Start()
            End If
        End If
    End Sub

    Private Sub OnPromptTimerTick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Unhooking and disposing first makes the tick run only once, even if later steps
            ' throw.
            RemoveHandler CType(sender, Timer).Tick, AddressOf OnPromptTimerTick
            CType(sender, Timer).Dispose()

            Me.LoadRootComponentNames()

            ' expand all children with ControlManagers
            Dim compi As System.ComponentModel.Component
            ' The returned manager is discarded. The lookup is done for every component before the
            ' string-source query below.
            For Each compi In Me.GetComponents()
                Manager.LookupControlManager(compi)
            Next

            ' we need to ask if they want to manage their strings
            Dim vMgrs As FormManager.ControlManager() = Manager.GetControlManagersWithStringSourceType(GetType(IStringSource))

            If vMgrs.Length = 0 Then
                ' we're done if there's no managers that use a StringSource
                Exit Sub
            End If

            Dim vMgr As FormManager.ControlManager
            ' Each source is loaded before its Count is read. The first non-empty one ends the
            ' method: with three managers where the second has 5 strings, the third is never
            ' loaded and no prompt shows.
            For Each vMgr In vMgrs
                CType(vMgr.StringSource, IStringSource).Load()
                If CType(vMgr.StringSource, IStringSource).Count > 0 Then
                    ' done if ANY of the StringSources in this component contain strings
                    ' they have strings for autocomplete so don't nag them
                    Exit Sub
                End If
            Next

            Dim vDlg As New ManageStringsPrompt(Me.RootComponentName)
            Dim vResult As DialogResult = vDlg.ShowDialog()
            ' The opt-out is saved whether the user chose OK or not.
            If vDlg.DontShowThisAnymore.Checked Then
                ' save setting
                Common.SetUserSetting(ShowPromptKeyName, "no")
            End If
            vDlg.Dispose()
            If Not (vResult = DialogResult.OK) Then
                Exit Sub
            End If
            ManageAutoCompleteStrings()
        Catch ex As Exception
            ' Errors are swallowed and only written to the trace when the switch enables error
            ' tracing.
            If Common.Switch.TraceError Then
                Trace.WriteLine(ex.ToString(), "AutoComplete")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Used by both the prompt path and the designer verb. The dialog is disposed in Finally, even
    ''' when construction or display fails.
    ''' </summary>
    Private Sub ManageAutoCompleteStrings()
        Dim vDlg As ManageStrings = Nothing
        Try
            vDlg = New ManageStrings(Me)
            vDlg.ShowDialog()
        Catch ex As Exception
            If Common.Switch.TraceError Then
                Trace.WriteLine(ex.ToString(), "AutoComplete")
            End If
            Return
        Finally
            If Not vDlg Is Nothing Then vDlg.Dispose()
        End Try
    End Sub

    Private Sub OnManageStringsVerb(ByVal sender As Object, ByVal e As EventArgs)
        ManageAutoCompleteStrings()
    End Sub

    Private Sub OnComponentAdding(ByVal Sender As Object, ByVal e As ComponentEventArgs)
        ' Throwing during ComponentAdding makes the designer refuse the add.
        If TypeOf e.Component Is FormManager Then
            Throw New InvalidOperationException("Only one instance of " & GetType(FormManager).FullName & " can be added to a container.")
        End If
    End Sub

    Private Sub OnComponentAdded(ByVal Sender As Object, ByVal e As ComponentEventArgs)
        ' Only components that have a control manager get a Namespace. For example, a component
        ' sited as "TextBox1" gets the Namespace "TextBox1".
        Dim vPropMgr As FormManager.ControlManager = Manager.LookupControlManager(e.Component)
        If Not vPropMgr Is Nothing Then
            vPropMgr.Namespace = e.Component.Site.Name
        End If
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        If disposing Then
            If Not Me._ChangeService Is Nothing Then
                RemoveHandler Me._ChangeService.ComponentAdding, AddressOf OnComponentAdding
                RemoveHandler Me._ChangeService.ComponentAdded, AddressOf OnComponentAdded
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no host this reports False, so Initialize takes the new-component path.
    ''' </summary>
    Private ReadOnly Property IsLoading() As Boolean
        Get
            Dim vHost As IDesignerHost = CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost)
            If Not vHost Is Nothing Then
                Return vHost.Loading
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' For example, "MyApp.Forms.MainForm" gives the full name unchanged and the short name
    ''' "MainForm". A missing host or class name sets both to "Unknown".
    ''' </summary>
    Private Sub LoadRootComponentNames()
        Dim vHost As IDesignerHost = CType(Me.GetService(GetType(IDesignerHost)), IDesignerHost)
        If vHost Is Nothing OrElse vHost.RootComponentClassName Is Nothing Then
            Me._RootComponentName = "Unknown"
            Me._RootComponentFullName = Me._RootComponentName
            Return
        End If

        Me._RootComponentFullName = vHost.RootComponentClassName

        ' parse out name
        Dim i As Integer = Me._RootComponentFullName.LastIndexOf("."c)
        ' A dot at index 0, as in ".Main", gives i = 0, so the whole string is kept as the short
        ' name.
        If i > 0 Then
            Me._RootComponentName = Me._RootComponentFullName.Substring(i + 1)
        Else
            Me._RootComponentName = Me._RootComponentFullName
        End If
    End Sub

    Private ReadOnly Property Manager() As FormManager
        Get
            Return CType(Component, FormManager)
        End Get
    End Property


    ''' <summary>
    ''' A new collection with both verbs is built on every read of this property.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property Verbs() As System.ComponentModel.Design.DesignerVerbCollection
        Get
            Dim vVerbs As New System.ComponentModel.Design.DesignerVerbCollection(New System.ComponentModel.Design.DesignerVerb() {New System.ComponentModel.Design.DesignerVerb("Manage AutoComplete Strings", New EventHandler(AddressOf OnManageStringsVerb))})
            vVerbs.Add(New System.ComponentModel.Design.DesignerVerb("Evaluation Info", New EventHandler(AddressOf OnEvalVerb)))
            Return vVerbs
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other handlers, a failure here is also shown to the user in a message box as well
    ''' as traced.
    ''' </summary>
    Private Sub OnEvalVerb(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim vDlg As New NagScreenDialog()
            vDlg.ShowDialog()
            vDlg.Dispose()
        Catch ex As Exception
            If Common.Switch.TraceError Then
                Trace.WriteLine(ex.ToString(), "AutoComplete")
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
End Namespace
