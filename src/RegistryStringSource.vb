' Keeps auto-complete strings as value names under a per-user registry key and works on them in
' memory between loads and saves. Load replaces the in-memory list with the key's value names and
' drops pending changes. AddString and RemoveString edit the sorted list and queue the change, and
' Save writes only the queued removals and additions. Item and Count read the sorted list, so
' callers see the strings in case-insensitive order.
Imports System.ComponentModel
Imports System.Collections
Imports Microsoft.Win32

''' <summary>
''' Represents a string source persisted in the Windows registry. 
''' </summary>
''' <remarks>
''' <para>
''' The auto-complete list is stored in the Windows registry under HKEY_CURRENT_USER\Software\QuabeTro\AutoComplete
''' </para>
''' </remarks>
<System.ComponentModel.TypeConverter(GetType(Design.StringSourceConverter))> _
Public NotInheritable Class RegistryStringSource
    Implements IStringSource
    '
#Region "Member variables"
    '
    Private _BaseKey As RegistryKey = Registry.CurrentUser
    Private _SubkeyName As String = "Software\QuabeTro\AutoComplete"
    ''' <summary>
    ''' Keys are the strings and values are unused; the comparer makes "Foo" and "foo" one entry.
    ''' </summary>
    Private _List As New SortedList(New CaseInsensitiveComparer)
    ''' <summary>
    ''' Pending changes, written and cleared by Save.
    ''' </summary>
    Private _ListToAdd As New ArrayList
    Private _ListToRemove As New ArrayList
    '
#End Region
    '
#Region "Initialize"
    '
    ''' <summary>
    ''' Initializes a new instance of the <see cref="RegistryStringSource"/> class.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="RegistryStringSource"/> class.
    ''' </summary>
    ''' <param name="namespace">The namespace.</param>
    Public Sub New(ByVal [namespace] As String)
        MyBase.New()
        If [namespace] Is Nothing Then
            [namespace] = String.Empty
        End If
        ' A leading backslash is added unless one is present. For example, "Search" gives
        ' "Software\QuabeTro\AutoComplete\Search", and Nothing or empty gives
        ' "Software\QuabeTro\AutoComplete\".
        If [namespace].IndexOf("\"c) <> 0 Then
            [namespace] = "\" + [namespace]
        End If
        ' Appended once, so the key path is fixed for the object's life.
        _SubkeyName += [namespace]
    End Sub
    '
#End Region
    '
#Region "Methods"
    '
    Private Sub IStringSource_Load() Implements IStringSource.Load
        Dim key As RegistryKey
        Try
            _List.Clear()
            _ListToAdd.Clear()
            _ListToRemove.Clear()

            ' CreateSubKey opens the key or creates it if missing, so a first Load gives an empty
            ' list instead of failing.
            key = _BaseKey.CreateSubKey(_SubkeyName)
            Dim names() As String = key.GetValueNames()
            Dim name As String
            For Each name In names
                ' Skips value names that differ only by case, which the case-insensitive list
                ' would otherwise reject as duplicate keys.
                If Not _List.ContainsKey(name) Then
                    _List.Add(name, Nothing)
                End If
            Next
        Finally
            If key IsNot Nothing Then
                key.Close()
            End If
        End Try
    End Sub

    Private Sub IStringSource_Save() Implements IStringSource.Save
        '
        Dim key As RegistryKey
        Dim name As String
        '
        Try
            key = _BaseKey.CreateSubKey(Me._SubkeyName)
            '
            For Each name In _ListToRemove
                ' False means a name already absent from the registry is ignored. Removals run
                ' before additions, so a string that was removed and then re-added before saving
                ' sits in both lists and ends up stored.
                key.DeleteValue(name, False)
            Next
            _ListToRemove.Clear()
            '
            For Each name In _ListToAdd
                ' Only the value name carries the string; its data is empty.
                key.SetValue(name, String.Empty)
            Next
            _ListToAdd.Clear()
            '
        Finally
            If key IsNot Nothing Then
                key.Close()
            End If
        End Try
        '
    End Sub

    Private Sub IStringSource_AddString(ByVal s As String) Implements IStringSource.AddString
        ' Nothing, empty and duplicate strings (ignoring case) are dropped without error.
        If s IsNot Nothing AndAlso s.Length > 0 AndAlso Not _List.ContainsKey(s) Then
            _List.Add(s, Nothing)
            _ListToAdd.Add(s)
        End If
    End Sub

    Private Sub IStringSource_RemoveString(ByVal s As String) Implements IStringSource.RemoveString
        If _List.ContainsKey(s) Then
            _List.Remove(s)
            ' Removing a string added since the last save also cancels its pending addition.
            _ListToAdd.Remove(s)
            _ListToRemove.Add(s)
        End If
    End Sub

    Private ReadOnly Property IStringSource_Item(ByVal i As Integer) As String Implements IStringSource.Item
        Get
            ' i indexes the sorted order, from 0 to Count - 1.
            Return CType(_List.GetKey(i), String)
        End Get
    End Property

    Private ReadOnly Property IStringSource_Count() As Integer Implements IStringSource.Count
        Get
            Return _List.Count
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "Registry"
    End Function
    '
#End Region
    '
End Class
'
