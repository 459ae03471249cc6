' Stand-in for the Windows shell's auto-complete objects, for machines without COM: the
' .vbproj compiles this file in place of src/Interop/ShellClasses.vb when the build does not run
' on Windows. As the user types, it appends the rest of the first matching string of its list
' and selects what it appended; it shows no drop-down of suggestions. History and recent files
' do not exist here, so those lists are empty.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Interop

    ''' <summary>
    ''' Completes the text of the edit control that Init is given from the list given with it.
    ''' </summary>
    Public Class AutoCompleteClass
        Implements IAutoComplete2

        Private Const ACO_AUTOAPPEND As UInt32 = 2

        Private _Edit As TextBoxBase
        Private _List As Object
        Private _Options As UInt32
        Private _Enabled As Boolean = True
        Private _Appending As Boolean
        Private _Deleting As Boolean

        Public Sub Init(ByVal hwndEdit As IntPtr, ByVal punkACL As Object, ByVal pwszRegKeyPath As String, ByVal pwszQuickComplete As String) Implements IAutoComplete2.Init
            _Edit = CType(Control.FromHandle(hwndEdit), TextBoxBase)
            _List = punkACL
            AddHandler _Edit.KeyDown, AddressOf OnKeyDown
            AddHandler _Edit.TextChanged, AddressOf OnTextChanged
        End Sub

        Public Sub Enable(ByVal fEnable As Boolean) Implements IAutoComplete2.Enable
            _Enabled = fEnable
        End Sub

        Public Sub SetOptions(ByVal dwFlag As UInt32) Implements IAutoComplete2.SetOptions
            _Options = dwFlag
        End Sub

        Public Sub GetOptions(ByRef pdwFlag As UInt32) Implements IAutoComplete2.GetOptions
            pdwFlag = _Options
        End Sub

        Private Sub OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            ' Text that the user deletes is not appended again.
            _Deleting = e.KeyCode = Keys.Back OrElse e.KeyCode = Keys.Delete
        End Sub

        Private Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _Appending OrElse _Deleting OrElse Not _Enabled OrElse (_Options And ACO_AUTOAPPEND) = 0 Then
                Return
            End If
            Dim typed As String = _Edit.Text
            Dim match As String = FindMatch(typed)
            If match IsNot Nothing Then
                _Appending = True
                Try
                    _Edit.Text = typed + match.Substring(typed.Length)
                    _Edit.Select(typed.Length, match.Length - typed.Length)
                Finally
                    _Appending = False
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Returns the first string of the list that is longer than the typed text and starts
        ''' with it, case ignored. A typed folder is expanded first.
        ''' </summary>
        Private Function FindMatch(ByVal typed As String) As String
            If typed.Length = 0 Then
                Return Nothing
            End If
            Dim folderEnd As Integer = typed.LastIndexOfAny(New Char() {"\"c, "/"c})
            If folderEnd >= 0 Then
                CType(_List, IACList).Expand(typed.Substring(0, folderEnd + 1))
            End If
            Dim strings As UCOMIEnumString = CType(_List, UCOMIEnumString)
            Dim fetched(0) As String
            strings.Reset()
            While strings.Next(1, fetched, 0) = 0
                If fetched(0).Length > typed.Length AndAlso fetched(0).StartsWith(typed, StringComparison.OrdinalIgnoreCase) Then
                    Return fetched(0)
                End If
            End While
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Enumerates the strings that a stand-in list holds.
    ''' </summary>
    Public MustInherit Class ShellList
        Implements IACList, UCOMIEnumString

        Protected ReadOnly Strings As New ArrayList
        Private _Current As Integer

        Public Overridable Sub Expand(ByVal pszExpand As String) Implements IACList.Expand
        End Sub

        Public Sub Clone(ByRef ppenum As UCOMIEnumString) Implements UCOMIEnumString.Clone
            ppenum = CType(MemberwiseClone(), UCOMIEnumString)
        End Sub

        Public Function [Next](ByVal celt As Integer, ByVal rgelt() As String, ByRef pceltFetched As Integer) As Integer Implements UCOMIEnumString.Next
            pceltFetched = 0
            While pceltFetched < celt AndAlso _Current < Strings.Count
                rgelt(pceltFetched) = CStr(Strings(_Current))
                pceltFetched += 1
                _Current += 1
            End While
            Return If(pceltFetched = celt, 0, 1)
        End Function

        Public Function Reset() As Integer Implements UCOMIEnumString.Reset
            _Current = 0
            Return 0
        End Function

        Public Function Skip(ByVal celt As Integer) As Integer Implements UCOMIEnumString.Skip
            Dim wanted As Integer = _Current + celt
            _Current = Math.Min(wanted, Strings.Count)
            Return If(wanted > Strings.Count, 1, 0)
        End Function

    End Class

    ''' <summary>
    ''' Lists the entries of the folder that was last expanded, each under its full path.
    ''' </summary>
    Public Class ACListISFClass
        Inherits ShellList
        Implements IACList2

        Private _Options As UInt32

        Public Overrides Sub Expand(ByVal pszExpand As String) Implements IACList2.Expand
            Strings.Clear()
            If Directory.Exists(pszExpand) Then
                Strings.AddRange(Directory.GetFileSystemEntries(pszExpand))
                Strings.Sort()
            End If
        End Sub

        Public Sub SetOptions(ByVal dwFlag As UInt32) Implements IACList2.SetOptions
            _Options = dwFlag
        End Sub

        Public Sub GetOptions(ByRef pdwFlag As UInt32) Implements IACList2.GetOptions
            pdwFlag = _Options
        End Sub

    End Class

    ''' <summary>
    ''' The history list, which is empty here.
    ''' </summary>
    Public Class ACLHistoryClass
        Inherits ShellList
    End Class

    ''' <summary>
    ''' The list of most-recently used files, which is empty here.
    ''' </summary>
    Public Class ACLMRUClass
        Inherits ShellList
    End Class

End Namespace
