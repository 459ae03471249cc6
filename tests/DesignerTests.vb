Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports Microsoft.Win32
Imports QuabeTro.Windows.Forms.AutoComplete.Design

''' <summary>
''' Drives the AutoComplete design-time code the way a forms designer would: each test loads a Form
''' into a fresh DesignSurface and adds managers and text boxes through the host, and a polling
''' helper waits for the dialogs this opens and clicks through them. The user's prompt setting is
''' saved when the fixture is built, forced per test, and put back in Dispose along with the
''' registry strings and every surface created. A small class acts as both property grid and editor
''' service, so the string-source editor can run without a real grid.
''' </summary>
Public Class DesignerTests
    Implements IDisposable

    Private Const PromptSetting As String = "ShowManageStringsPrompt"
    ''' <summary>
    ''' The setting is read once, before any test changes it, so that Dispose can restore the user's
    ''' own choice.
    ''' </summary>
    Private ReadOnly _Prompting As String = Common.GetUserSetting(PromptSetting, "yes")
    ''' <summary>
    ''' Every surface NewFormHost creates is collected here so that Dispose can tear it down.
    ''' </summary>
    Private ReadOnly _Surfaces As New ArrayList

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim surface As DesignSurface
        For Each surface In _Surfaces
            surface.Dispose()
        Next
        Common.SetUserSetting(PromptSetting, _Prompting)
        ' Passing False means no exception is thrown when a test never wrote strings under this
        ' key.
        Registry.CurrentUser.DeleteSubKeyTree("Software\QuabeTro\AutoComplete\TestsDesignBox", False)
    End Sub

    ''' <summary>
    ''' Loads a new form into a design surface, as a forms designer does.
    ''' </summary>
    Private Function NewFormHost(ByVal prompting As String) As IDesignerHost
        ' The setting is written before the surface loads, so the designers created afterwards see
        ' the value the test asked for.
        Common.SetUserSetting(PromptSetting, prompting)
        Dim surface As New DesignSurface
        _Surfaces.Add(surface)
        surface.BeginLoad(GetType(Form))
        Return CType(surface.GetService(GetType(IDesignerHost)), IDesignerHost)
    End Function

    ''' <summary>
    ''' Runs the action on the first dialog of type T that opens while messages are pumped,
    ''' for at most two seconds; returns whether one opened.
    ''' </summary>
    Private Function WhenShown(Of T As Form)(ByVal action As Action(Of T), ByVal opening As Action) As Boolean
        Dim shown As Boolean
        ' A timer is used because opening may call ShowDialog and block: the modal loop still
        ' dispatches WM_TIMER, so the tick can find the dialog and act on it from inside that
        ' loop.
        Using timer As New Timer
            timer.Interval = 50
            AddHandler timer.Tick, Sub()
                                       Dim form As Form
                                       For Each form In Application.OpenForms
                                           ' The shown flag stops later ticks from acting twice if
                                           ' the dialog is still open or another one of the same
                                           ' type appears.
                                           If TypeOf form Is T AndAlso Not shown Then
                                               shown = True
                                               action(CType(form, T))
                                               Exit For
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            ' The timer is started before opening is called, so a modal dialog is already being
            ' watched when its own message loop takes over.
            opening()
            Dim until As Date = Date.Now.AddSeconds(2)
            ' If opening returned without showing anything, messages are pumped until two seconds
            ' have passed, and the result is False, which the opt-out test relies on.
            While Not shown AndAlso Date.Now < until
                Application.DoEvents()
            End While
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub OneManagerPerFormNamesNewControlsAndOffersTheVerbs()
        Dim host As IDesignerHost = NewFormHost("no")
        Dim manager As FormManager = CType(host.CreateComponent(GetType(FormManager), "formManager1"), FormManager)
        ' Only one FormManager may exist on a design surface; asking for a second one must throw.
        Assert.Throws(Of InvalidOperationException)(Sub() host.CreateComponent(GetType(FormManager), "formManager2"))

        Dim box As Object = host.CreateComponent(GetType(TextBox), "textBox1")
        ' A TextBox added after the manager gets a control manager whose Namespace is the
        ' component's site name.
        Assert.Equal("textBox1", manager.LookupControlManager(box).Namespace)

        Dim designer As IDesigner = host.GetDesigner(manager)
        ' The verb order matters: the other tests take Verbs(0) as the string-management command.
        Assert.Equal(New String() {"Manage AutoComplete Strings", "Evaluation Info"}, New String() {designer.Verbs(0).Text, designer.Verbs(1).Text})
        designer.Dispose()
        ' This line would throw if disposing the designer did not free the one-manager slot, so it
        ' checks that a new manager is allowed after disposal.
        host.CreateComponent(GetType(FormManager), "formManager3")
    End Sub

    <Fact>
    Public Sub ManageStringsStoresChangesOnOkAndDropsThemOnCancel()
        Dim host As IDesignerHost = NewFormHost("no")
        Dim manager As FormManager = CType(host.CreateComponent(GetType(FormManager), "formManager1"), FormManager)
        ' The box's name becomes its namespace, and it matches the registry key that Dispose
        ' removes.
        host.CreateComponent(GetType(TextBox), "TestsDesignBox")
        Dim manageStrings As DesignerVerb = host.GetDesigner(manager).Verbs(0)

        ' Adding alpha and beta, then removing alpha and pressing OK, should leave only beta
        ' stored.
        Assert.True(WhenShown(Of ManageStrings)(Sub(dialog)
                                                    dialog.NewString.Text = "alpha"
                                                    dialog.AddButton.PerformClick()
                                                    dialog.NewString.Text = "beta"
                                                    dialog.AddButton.PerformClick()
                                                    dialog.StringList.SelectedItem = "alpha"
                                                    dialog.RemoveButton.PerformClick()
                                                    dialog.OkButton.PerformClick()
                                                End Sub, AddressOf manageStrings.Invoke))
        ' Gamma is added and then cancelled, so the store should still hold only beta.
        Assert.True(WhenShown(Of ManageStrings)(Sub(dialog)
                                                    dialog.NewString.Text = "gamma"
                                                    dialog.AddButton.PerformClick()
                                                    dialog.CancelDialogButton.PerformClick()
                                                End Sub, AddressOf manageStrings.Invoke))

        Dim stored As IStringSource = New RegistryStringSource("TestsDesignBox")
        stored.Load()
        Assert.Equal(1, stored.Count)
        Assert.Equal("beta", stored.Item(0))
    End Sub

    <Fact>
    Public Sub PromptOpensForANewManagerUntilTheUserOptsOut()
        Dim host As IDesignerHost = NewFormHost("yes")
        ' With prompting on, adding a manager and then a text box opens the prompt; ticking the
        ' opt-out box and cancelling must still write "no".
        Assert.True(WhenShown(Of ManageStringsPrompt)(Sub(dialog)
                                                          dialog.DontShowThisAnymore.Checked = True
                                                          dialog.CancelDialogButton.PerformClick()
                                                      End Sub, Sub()
                                                                   host.CreateComponent(GetType(FormManager), "formManager1")
                                                                   host.CreateComponent(GetType(TextBox), "TestsDesignBox")
                                                               End Sub))
        Assert.Equal("no", Common.GetUserSetting(PromptSetting, "yes"))

        host = NewFormHost("no")
        ' With prompting off, no prompt should appear within two seconds; the close action only
        ' runs if one appears anyway.
        Assert.False(WhenShown(Of ManageStringsPrompt)(Sub(dialog) dialog.Close(), Sub() host.CreateComponent(GetType(FormManager), "formManager1")))
    End Sub

    ''' <summary>
    ''' Hosts the editor's drop-down as the property grid does, picks an item and presses a key.
    ''' </summary>
    Private Class PropertyGridService
        Implements ITypeDescriptorContext, IWindowsFormsEditorService

        ''' <summary>
        ''' Choice is the list index to select; Key is the key sent once it is selected.
        ''' </summary>
        Public Choice As Integer
        Public Key As Keys
        ''' <summary>
        ''' Offered and Selected record what the editor put in the list and what it had preselected,
        ''' before Choice is applied.
        ''' </summary>
        Public Offered As New ArrayList
        Public Selected As Object

        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
            ' The list is placed on a shown form so it gets a window handle, which Handle and the
            ' key message need.
            Using dropDown As New Form
                dropDown.Controls.Add(control)
                dropDown.Show()
                Dim list As ListBox = CType(control, ListBox)
                Offered.AddRange(list.Items)
                Selected = list.SelectedItem
                list.SelectedIndex = Choice
                ' &H100 is WM_KEYDOWN; PreProcessMessage lets the list's key handling decide
                ' whether the choice is accepted.
                list.PreProcessMessage(Message.Create(list.Handle, &H100, New IntPtr(Key), IntPtr.Zero))
            End Using
        End Sub

        ''' <summary>
        ''' Nothing to do: the host form closes when the Using block in DropDownControl ends.
        ''' </summary>
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Return dialog.ShowDialog()
        End Function

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Returning itself for every service type lets the editor find
            ' IWindowsFormsEditorService through the context it is given.
            Return Me
        End Function

        Public ReadOnly Property Container() As IContainer Implements ITypeDescriptorContext.Container
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Instance() As Object Implements ITypeDescriptorContext.Instance
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property PropertyDescriptor() As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return Nothing
            End Get
        End Property

        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            ' Returning True allows the change to go ahead.
            Return True
        End Function

        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
    End Class

    <Fact>
    Public Sub StringSourceEditorOffersTheFourSourcesAndReturnsTheChoiceOnlyOnEnter()
        Dim current As New HistoryStringSource
        ' Index 1 with Enter should yield the second offered source, File System.
        Dim grid As New PropertyGridService With {.Choice = 1, .Key = Keys.Enter}
        Dim editor As New StringSourceEditor

        Assert.IsType(Of FileSystemStringSource)(editor.EditValue(grid, grid, current))
        Assert.Equal(New String() {"Registry", "File System", "History List", "MRU Files"}, Array.ConvertAll(grid.Offered.ToArray(), Function(item) item.ToString()))
        ' The editor preselects the entry matching the current value's type, History List here.
        Assert.IsType(Of HistoryStringSource)(grid.Selected)

        grid.Key = Keys.Escape
        ' With Escape the editor must hand back the very same instance it was given, not a new
        ' one.
        Assert.Same(current, editor.EditValue(grid, grid, current))
    End Sub

End Class
