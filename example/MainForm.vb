''' <summary>
''' A form that remembers the names typed into its first box and completes file names in its
''' second.
''' </summary>
Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Disposes the components container, and FormManager1 with it, only on an explicit dispose;
    ''' the base form is disposed in either case.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' InitializeComponent adds this manager to components and gives NameTextBox a registry source
    ''' and FileTextBox a file-system source.
    ''' </summary>
    Friend WithEvents FormManager1 As QuabeTro.Windows.Forms.AutoComplete.FormManager
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FileLabel As System.Windows.Forms.Label
    Friend WithEvents FileTextBox As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.FormManager1 = New QuabeTro.Windows.Forms.AutoComplete.FormManager(Me.components)
        Me.NameLabel = New System.Windows.Forms.Label
        Me.NameTextBox = New System.Windows.Forms.TextBox
        Me.FileLabel = New System.Windows.Forms.Label
        Me.FileTextBox = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(12, 15)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(60, 20)
        Me.NameLabel.TabIndex = 0
        Me.NameLabel.Text = "Name:"
        '
        'NameTextBox
        '
        Me.FormManager1.GetAutoComplete(Me.NameTextBox).Namespace = "NameTextBox"
        Me.FormManager1.GetAutoComplete(Me.NameTextBox).StringSource = New QuabeTro.Windows.Forms.AutoComplete.RegistryStringSource
        Me.NameTextBox.Location = New System.Drawing.Point(78, 12)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(280, 20)
        Me.NameTextBox.TabIndex = 1
        '
        'FileLabel
        '
        Me.FileLabel.Location = New System.Drawing.Point(12, 45)
        Me.FileLabel.Name = "FileLabel"
        Me.FileLabel.Size = New System.Drawing.Size(60, 20)
        Me.FileLabel.TabIndex = 2
        Me.FileLabel.Text = "File:"
        '
        'FileTextBox
        '
        Me.FormManager1.GetAutoComplete(Me.FileTextBox).Namespace = "FileTextBox"
        Me.FormManager1.GetAutoComplete(Me.FileTextBox).StringSource = New QuabeTro.Windows.Forms.AutoComplete.FileSystemStringSource
        Me.FileTextBox.Location = New System.Drawing.Point(78, 42)
        Me.FileTextBox.Name = "FileTextBox"
        Me.FileTextBox.Size = New System.Drawing.Size(280, 20)
        Me.FileTextBox.TabIndex = 3
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(370, 77)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.FileLabel)
        Me.Controls.Add(Me.FileTextBox)
        Me.Name = "MainForm"
        Me.Text = "AutoComplete Example"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    <System.STAThread()> Public Shared Sub Main()
        Application.Run(New MainForm)
    End Sub

End Class
