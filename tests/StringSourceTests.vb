Imports Microsoft.Win32

''' <summary>
''' Checks the registry-backed string store, its COM enumerator adapter, its design-time converter
''' and the per-user settings helpers. Most tests begin from LoadedSource, change strings, Save, and
''' read them back through a second loaded instance. Dispose removes the test namespace key, so
''' every test starts from an empty store.
''' </summary>
Public Class StringSourceTests
    Implements IDisposable

    Private Const TestNamespace As String = "Tests.StringSource"

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree("Software\QuabeTro\AutoComplete\" + TestNamespace, False)
    End Sub

    ''' <summary>
    ''' Load is called before the source is returned, so tests start from what is actually stored.
    ''' </summary>
    Private Function LoadedSource() As IStringSource
        Dim source As IStringSource = New RegistryStringSource(TestNamespace)
        source.Load()
        Return source
    End Function

    <Fact>
    Public Sub SavedStringsComeBackSortedWithoutEmptyOrCaseOnlyDuplicates()
        Dim source As IStringSource = LoadedSource()
        source.AddString("pear")
        source.AddString("Apple")
        ' Empty and Nothing strings are dropped, and "PEAR" counts as a case-only duplicate of
        ' "pear", so the first spelling is kept: two strings come back, sorted as Apple then pear.
        source.AddString("")
        source.AddString(Nothing)
        source.AddString("PEAR")
        source.Save()

        Dim loaded As IStringSource = LoadedSource()
        Assert.Equal(2, loaded.Count)
        Assert.Equal("Apple", loaded.Item(0))
        Assert.Equal("pear", loaded.Item(1))
    End Sub

    <Fact>
    Public Sub RemovedStringIsGoneAfterSaveAndLoadDropsUnsavedChanges()
        Dim source As IStringSource = LoadedSource()
        source.AddString("one")
        source.AddString("two")
        source.AddString("three")
        source.RemoveString("three")
        source.Save()
        source.RemoveString("one")
        source.Save()
        source.AddString("four")
        ' Load throws away "four", which was never saved, leaving only "two" after three was
        ' removed before the first save and one before the second.
        source.Load()

        Assert.Equal(1, source.Count)
        Assert.Equal("two", source.Item(0))
        Assert.Equal(1, LoadedSource().Count)
    End Sub

    <Fact>
    Public Sub AdapterEnumeratesInChunksSkipsResetsAndClones()
        Dim source As IStringSource = LoadedSource()
        source.AddString("a")
        source.AddString("b")
        source.AddString("c")
        Dim adapter As New StringSourceACListAdapter(source)
        ' A two-element buffer lets a request for two strings succeed fully or come up short.
        Dim strings(1) As String
        Dim fetched As Integer = -1

        ' As with COM enumerators, 0 (S_OK) means all requested strings were returned and 1
        ' (S_FALSE) means fewer were.
        Assert.Equal(0, adapter.Next(2, strings, fetched))
        Assert.Equal(New String() {"a", "b"}, strings)
        Assert.Equal(2, fetched)
        Dim clone As Runtime.InteropServices.UCOMIEnumString = Nothing
        ' The clone starts at the adapter's current position, index 2, and then moves
        ' independently of it.
        adapter.Clone(clone)
        Assert.Equal(1, adapter.Next(2, strings, fetched))
        Assert.Equal("c", strings(0))
        Assert.Equal(1, fetched)

        Assert.Equal(0, clone.Next(1, strings, 0))
        Assert.Equal("c", strings(0))
        ' Skipping past the end leaves nothing, so the next request comes back short.
        clone.Skip(5)
        Assert.Equal(1, clone.Next(1, strings, 0))

        adapter.Reset()
        Assert.Equal(0, adapter.Next(1, strings, 0))
        Assert.Equal("a", strings(0))
    End Sub

    <Fact>
    Public Sub ConverterWritesAConstructorCallThatMakesTheSameType()
        Dim converter As ComponentModel.TypeConverter = ComponentModel.TypeDescriptor.GetConverter(GetType(RegistryStringSource))
        Dim descriptor As ComponentModel.Design.Serialization.InstanceDescriptor = CType(converter.ConvertTo(New RegistryStringSource(TestNamespace), GetType(ComponentModel.Design.Serialization.InstanceDescriptor)), ComponentModel.Design.Serialization.InstanceDescriptor)

        ' Invoking the descriptor runs the constructor call it describes; the result must be the
        ' same type that was converted.
        Assert.IsType(Of RegistryStringSource)(descriptor.Invoke())
    End Sub

    <Fact>
    Public Sub UserSettingFallsBackToTheDefaultAndReadsBackWhatWasSet()
        ' A fresh GUID means a value left by an earlier run cannot make the read-back pass by
        ' accident.
        Dim value As String = Guid.NewGuid().ToString()
        Assert.Equal("default", Common.GetUserSetting("Tests.NeverSet", "default"))
        Common.SetUserSetting("Tests.Setting", value)
        Assert.Equal(value, Common.GetUserSetting("Tests.Setting", "default"))
    End Sub

End Class
