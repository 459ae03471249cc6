' Shows a drop-down list of the four string source kinds in the property grid and returns the one
' the user picks. EditValue builds a StringSourceListBox, hooks its Enter and Escape events, and
' blocks in DropDownControl until the drop-down closes. The event handlers record which key closed
' it in _EnterPressed and then close the drop-down. Only a choice confirmed with Enter or a
' double-click replaces the value; any other close keeps the old one.
Imports System.Windows.Forms.Design

Namespace Design

    ''' <summary>
    ''' Provides a string source selection dialog.
    ''' </summary>
    Public NotInheritable Class StringSourceEditor
        Inherits System.Drawing.Design.UITypeEditor
        '
#Region "Member variables"
        '
        Private _editorService As IWindowsFormsEditorService
        ''' <summary>
        ''' True only when the drop-down was closed by Enter or a double-click; it is reset before
        ''' each drop-down so an earlier choice is not reused.
        ''' </summary>
        Private _EnterPressed As Boolean
        '
#End Region
        '
#Region "Types"
        '
        Private NotInheritable Class StringSourceListBox
            Inherits ListBox
            '
#Region "Events"
            '
            Public Event EnterPressed As EventHandler
            Public Event EscapePressed As EventHandler
            '
#End Region
            '
#Region "Member variables"
            '
            Private _selectedSource As Object
            '
#End Region
            '
#Region "Initialize"
            '
            Public Sub New(ByVal selectedSource As Object)
                MyBase.New()
                ' Kept until the handle exists, because the items it is matched against are only
                ' added in CreateHandle.
                _selectedSource = selectedSource
                BorderStyle = System.Windows.Forms.BorderStyle.None
            End Sub
            '
#End Region
            '
#Region "Methods"
            '
            Protected Overrides Sub CreateHandle()
                MyBase.CreateHandle()
                ' Each entry is a new instance, and the list shows it through ToString, for
                ' example "Registry" or "File System".
                Items.Add(New RegistryStringSource(String.Empty))
                Items.Add(New FileSystemStringSource)
                Items.Add(New HistoryStringSource)
                Items.Add(New MostRecentlyUsedStringSource)

                If _selectedSource IsNot Nothing Then
                    SelectStringSource(_selectedSource)
                End If
            End Sub

            Private Sub SelectStringSource(ByVal source As Object)
                Dim obj As Object
                For Each obj In Items
                    ' Matching is by exact type, not by instance, so the current value's kind is
                    ' highlighted even though the list holds fresh objects; a value of any other
                    ' type leaves nothing selected.
                    If obj.GetType.Equals(source.GetType) Then
                        SelectedItem = obj
                        Exit For
                    End If
                Next
            End Sub

            Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

                Try
                    ' Returning True marks Enter or Escape as handled, so the key goes no further
                    ' once the editor has been told.
                    If keyData = Keys.Escape Then
                        RaiseEvent EscapePressed(Me, EventArgs.Empty)
                        Return True
                    End If

                    If keyData = Keys.Enter Then
                        RaiseEvent EnterPressed(Me, EventArgs.Empty)
                        Return True
                    End If

                    Return MyBase.ProcessDialogKey(keyData)

                Catch x As Exception
                    If Switch.TraceError Then
                        Trace.WriteLine(x.ToString, "AutoComplete")
                    End If
                End Try

            End Function

            Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
                MyBase.OnDoubleClick(e)
                ' A double-click with nothing selected does not confirm a choice.
                If SelectedIndex >= 0 Then
                    RaiseEvent EnterPressed(Me, e)
                End If
            End Sub
            '
#End Region
            '
        End Class
        '
#End Region

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

            ' DropDownControl and CloseDropDown both go through this field, which the key handlers
            ' also use while the drop-down is open.
            _editorService = CType(context.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If _editorService IsNot Nothing Then

                Dim lb As StringSourceListBox = New StringSourceListBox(value)
                AddHandler lb.EnterPressed, AddressOf OnEnterPressed
                AddHandler lb.EscapePressed, AddressOf OnEscapePressed
                _EnterPressed = False
                ' Blocks until ProcessKeyPressed calls CloseDropDown or the user clicks away; in
                ' the latter case _EnterPressed stays False.
                _editorService.DropDownControl(lb)
                RemoveHandler lb.EnterPressed, AddressOf OnEnterPressed
                RemoveHandler lb.EscapePressed, AddressOf OnEscapePressed

                ' Example: the user highlights History List and presses Enter, so a new
                ' HistoryStringSource is returned; pressing Escape returns the original value
                ' unchanged.
                If _EnterPressed AndAlso lb.SelectedItem IsNot Nothing Then
                    Return lb.SelectedItem
                End If

                Return value

            End If

        End Function

        Private Sub OnEnterPressed(ByVal sender As Object, ByVal e As EventArgs)
            ProcessKeyPressed(True)
        End Sub

        Private Sub OnEscapePressed(ByVal sender As Object, ByVal e As EventArgs)
            ProcessKeyPressed(False)
        End Sub

        Private Sub ProcessKeyPressed(ByVal enterKey As Boolean)
            Try
                ' Set before the drop-down is closed so EditValue sees it when DropDownControl
                ' returns.
                _EnterPressed = enterKey
                _editorService.CloseDropDown()
            Catch x As Exception
                If Switch.TraceError Then
                    Trace.WriteLine(x.ToString, "AutoComplete")
                End If
            End Try
        End Sub
        '
    End Class
    '
End Namespace
