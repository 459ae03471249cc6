Imports Microsoft.Win32

''' <summary>
''' Tests how FormManager remembers and completes text at run time, using real shown forms whose
''' text boxes keep their strings in the registry. Each test builds a TestForm with a namespace,
''' types into its box, and checks completion, how the per-control managers are looked up, or how
''' namespaces keep strings apart. Dispose deletes the common registry subtree that holds every
''' namespace used here.
''' </summary>
Public Class FormManagerTests
    Implements IDisposable

    ''' <summary>
    ''' A form as the forms designer writes it: a FormManager and a TextBox that keeps its strings
    ''' in the registry under the given namespace.
    ''' </summary>
    Private Class TestForm
        Inherits Form

        ''' <summary>
        ''' Each form gets its own container, so its manager is independent of the forms made by
        ''' other tests.
        ''' </summary>
        Public ReadOnly Manager As New FormManager(New ComponentModel.Container)
        Public ReadOnly Box As New TextBox

        Public Sub New(ByVal [namespace] As String)
            Controls.Add(Box)
            ' The namespace is set before the string source, so the registry source is created for
            ' the right key.
            Manager.GetAutoComplete(Box).Namespace = [namespace]
            Manager.GetAutoComplete(Box).StringSource = New RegistryStringSource
            ' Show creates the window handles, which validation and completion need.
            Show()
        End Sub
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree("Software\QuabeTro\AutoComplete\Tests.Form", False)
    End Sub

    <Fact>
    Public Sub ValidatedTextIsRememberedAndCompletedOnANewForm()
        Using form As New TestForm("Tests.Form\Fruit")
            form.Box.Text = "Quince"
            ' Validation is what makes the manager store the box's text.
            form.ValidateChildren()
        End Using

        Using form As New TestForm("Tests.Form\Fruit")
            form.Box.Text = "qu"
            ' Typing "qu" keeps the typed prefix, appends the rest of the stored word, and selects
            ' the added part: "qu" + "ince".
            Assert.Equal("quince", form.Box.Text)
            Assert.Equal("ince", form.Box.SelectedText)
        End Using
    End Sub

    <Fact>
    Public Sub ManagersAreMadeOnceForTextBoxesAndFoundByStringSourceType()
        Using form As New TestForm("Tests.Form\Lookup")
            Dim files As New TextBox
            ' This box is never added to the form; it only has to own a manager with a file-system
            ' source.
            form.Manager.GetAutoComplete(files).StringSource = New FileSystemStringSource

            ' A Label has no manager, and looking it up must not create one.
            Assert.Null(form.Manager.LookupControlManager(New Label))
            Assert.Same(form.Manager.LookupControlManager(form.Box), form.Manager.LookupControlManager(form.Box))
            ' Each type query returns only the manager whose source matches it, so the two boxes
            ' land in separate results.
            Assert.Equal(New FormManager.ControlManager() {form.Manager.GetAutoComplete(form.Box)}, form.Manager.GetControlManagersWithStringSourceType(GetType(IStringSource)))
            Assert.Equal(New FormManager.ControlManager() {form.Manager.GetAutoComplete(files)}, form.Manager.GetControlManagersWithStringSourceType(GetType(ISystemStringSource)))
        End Using
    End Sub

    <Fact>
    Public Sub StringsOfOneNamespaceAreNotOfferedToAnotherUntilItsNamespaceChanges()
        Dim fruit As IStringSource = New RegistryStringSource("Tests.Form\Fruit")
        fruit.AddString("Apple")
        fruit.Save()

        Using form As New TestForm("Tests.Form\Tree")
            form.Box.Text = "ap"
            ' Apple is stored only under Fruit, so a Tree box leaves "ap" uncompleted.
            Assert.Equal("ap", form.Box.Text)

            Dim manager As FormManager.ControlManager = form.Manager.GetAutoComplete(form.Box)
            manager.Namespace = "Tests.Form\Fruit"
            ' After the namespace changes, Load reads the strings of the new key.
            CType(manager.StringSource, IStringSource).Load()
            Assert.Equal("Apple", CType(manager.StringSource, IStringSource).Item(0))
        End Using
    End Sub

End Class
