Imports System.Collections
Imports System.ComponentModel

Namespace Design

    ''' <summary>
    ''' Lists the controls of the designed form whose string source is an
    ''' <see cref="IStringSource"/>, and adds and removes their strings. OK saves the changed
    ''' sources; Cancel drops the changes.
    ''' </summary>
    Friend Class ManageStrings
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The string sources, keyed by the site names that the control list shows.
        ''' </summary>
        Private _Sources As New Hashtable
        ''' <summary>
        ''' Each source the user added to or removed from, held once because Change checks Contains
        ''' first, so OnFormClosed saves or reloads it once however many edits were made.
        ''' </summary>
        Private _Changed As New ArrayList

        ''' <summary>
        ''' LookupControlManager makes a manager for any TextBox or ComboBox that lacks one, with a
        ''' registry source by default, so such a control is listed too; it returns Nothing for
        ''' other components, which are skipped, as are controls whose source is a system list.
        ''' </summary>
        Public Sub New(ByVal designer As FormManagerDesigner)
            MyBase.New()
            InitializeComponent()
            Me.Text = Res.GetString("ManageStringsCaption", designer.RootComponentName)
            Dim manager As FormManager = CType(designer.Component, FormManager)
            Dim component As IComponent
            For Each component In designer.GetComponents()
                Dim controlManager As FormManager.ControlManager = manager.LookupControlManager(component)
                If controlManager IsNot Nothing AndAlso TypeOf controlManager.StringSource Is IStringSource Then
                    ' Loading first makes the dialog start from the stored strings, not from
                    ' unsaved changes still held in memory.
                    CType(controlManager.StringSource, IStringSource).Load()
                    _Sources(component.Site.Name) = controlManager.StringSource
                    Me.ControlList.Items.Add(component.Site.Name)
                End If
            Next
            ' Choosing the first control raises SelectedIndexChanged, which fills StringList; with
            ' no controls both lists stay empty.
            If Me.ControlList.Items.Count > 0 Then
                Me.ControlList.SelectedIndex = 0
            End If
        End Sub

        Friend WithEvents ControlList As System.Windows.Forms.ListBox
        Friend WithEvents StringList As System.Windows.Forms.ListBox
        Friend WithEvents NewString As System.Windows.Forms.TextBox
        Friend WithEvents AddButton As System.Windows.Forms.Button
        Friend WithEvents RemoveButton As System.Windows.Forms.Button
        Friend WithEvents OkButton As System.Windows.Forms.Button
        Friend WithEvents CancelDialogButton As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.ControlList = New System.Windows.Forms.ListBox
            Me.StringList = New System.Windows.Forms.ListBox
            Me.NewString = New System.Windows.Forms.TextBox
            Me.AddButton = New System.Windows.Forms.Button
            Me.RemoveButton = New System.Windows.Forms.Button
            Me.OkButton = New System.Windows.Forms.Button
            Me.CancelDialogButton = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'ControlList
            '
            Me.ControlList.Location = New System.Drawing.Point(12, 12)
            Me.ControlList.Name = "ControlList"
            Me.ControlList.Size = New System.Drawing.Size(140, 212)
            Me.ControlList.TabIndex = 0
            '
            'StringList
            '
            Me.StringList.Location = New System.Drawing.Point(164, 12)
            Me.StringList.Name = "StringList"
            Me.StringList.Size = New System.Drawing.Size(220, 160)
            Me.StringList.TabIndex = 1
            '
            'NewString
            '
            Me.NewString.Location = New System.Drawing.Point(164, 178)
            Me.NewString.Name = "NewString"
            Me.NewString.Size = New System.Drawing.Size(139, 20)
            Me.NewString.TabIndex = 2
            '
            'AddButton
            '
            Me.AddButton.Location = New System.Drawing.Point(309, 176)
            Me.AddButton.Name = "AddButton"
            Me.AddButton.TabIndex = 3
            Me.AddButton.Text = "Add"
            '
            'RemoveButton
            '
            Me.RemoveButton.Location = New System.Drawing.Point(309, 204)
            Me.RemoveButton.Name = "RemoveButton"
            Me.RemoveButton.TabIndex = 4
            Me.RemoveButton.Text = "Remove"
            '
            'OkButton
            '
            Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.OkButton.Location = New System.Drawing.Point(228, 240)
            Me.OkButton.Name = "OkButton"
            Me.OkButton.TabIndex = 5
            Me.OkButton.Text = "OK"
            '
            'CancelDialogButton
            '
            Me.CancelDialogButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.CancelDialogButton.Location = New System.Drawing.Point(309, 240)
            Me.CancelDialogButton.Name = "CancelDialogButton"
            Me.CancelDialogButton.TabIndex = 6
            Me.CancelDialogButton.Text = "Cancel"
            '
            'ManageStrings
            '
            Me.CancelButton = Me.CancelDialogButton
            Me.ClientSize = New System.Drawing.Size(396, 275)
            Me.Controls.Add(Me.ControlList)
            Me.Controls.Add(Me.StringList)
            Me.Controls.Add(Me.NewString)
            Me.Controls.Add(Me.AddButton)
            Me.Controls.Add(Me.RemoveButton)
            Me.Controls.Add(Me.OkButton)
            Me.Controls.Add(Me.CancelDialogButton)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ManageStrings"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        ''' <summary>
        ''' Gets the string source of the chosen control, or Nothing when none is chosen.
        ''' </summary>
        Private ReadOnly Property SelectedSource() As IStringSource
            Get
                If Me.ControlList.SelectedItem Is Nothing Then
                    Return Nothing
                End If
                ' The list item is the site name string that the constructor used as the key.
                Return CType(_Sources(Me.ControlList.SelectedItem), IStringSource)
            End Get
        End Property

        ''' <summary>
        ''' Clears and refills StringList from Item(0) through Item(Count - 1), so after each add or
        ''' remove the list matches the source.
        ''' </summary>
        Private Sub ShowStrings()
            Me.StringList.Items.Clear()
            Dim source As IStringSource = Me.SelectedSource
            If source IsNot Nothing Then
                Dim i As Integer
                For i = 0 To source.Count - 1
                    Me.StringList.Items.Add(source.Item(i))
                Next
            End If
        End Sub

        Private Sub Change(ByVal source As IStringSource)
            If Not _Changed.Contains(source) Then
                _Changed.Add(source)
            End If
            ShowStrings()
        End Sub

        Private Sub OnControlListSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ControlList.SelectedIndexChanged
            ShowStrings()
        End Sub

        Private Sub OnAddButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
            Dim source As IStringSource = Me.SelectedSource
            If source IsNot Nothing Then
                ' The string goes only into the source's memory; it is written to storage when the
                ' dialog closes with OK.
                source.AddString(Me.NewString.Text)
                Me.NewString.Clear()
                Change(source)
            End If
        End Sub

        Private Sub OnRemoveButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
            Dim source As IStringSource = Me.SelectedSource
            ' A click needs both a chosen control and a chosen string; otherwise it does nothing.
            If source IsNot Nothing AndAlso Me.StringList.SelectedItem IsNot Nothing Then
                source.RemoveString(CStr(Me.StringList.SelectedItem))
                Change(source)
            End If
        End Sub

        ''' <summary>
        ''' OK saves the changed sources; closing the dialog any other way drops their changes by
        ''' loading them again.
        ''' </summary>
        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            ' DialogResult is OK only when OkButton closed the dialog; Cancel, Escape or any other
            ' close reloads each changed source and so drops its unsaved adds and removes.
            Dim source As IStringSource
            For Each source In _Changed
                If Me.DialogResult = DialogResult.OK Then
                    source.Save()
                Else
                    source.Load()
                End If
            Next
            ' The base call comes last, so FormClosed handlers run after the sources are saved or
            ' reloaded.
            MyBase.OnFormClosed(e)
        End Sub

    End Class

End Namespace
