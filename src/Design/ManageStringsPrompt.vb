Namespace Design

    ''' <summary>
    ''' Asks whether to manage the AutoComplete strings of a form whose string sources hold no
    ''' strings yet.
    ''' </summary>
    Friend Class ManageStringsPrompt
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The prompt is the ManageStringsPrompt resource formatted with the designed form's name;
        ''' the buttons set DialogResult, and this class never reads DontShowThisAnymore.
        ''' </summary>
        Public Sub New(ByVal rootComponentName As String)
            MyBase.New()
            InitializeComponent()
            Me.PromptLabel.Text = Res.GetString("ManageStringsPrompt", rootComponentName)
        End Sub

        Friend WithEvents PromptLabel As System.Windows.Forms.Label
        Friend WithEvents DontShowThisAnymore As System.Windows.Forms.CheckBox
        Friend WithEvents OkButton As System.Windows.Forms.Button
        Friend WithEvents CancelDialogButton As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.PromptLabel = New System.Windows.Forms.Label
            Me.DontShowThisAnymore = New System.Windows.Forms.CheckBox
            Me.OkButton = New System.Windows.Forms.Button
            Me.CancelDialogButton = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'PromptLabel
            '
            Me.PromptLabel.Location = New System.Drawing.Point(12, 12)
            Me.PromptLabel.Name = "PromptLabel"
            Me.PromptLabel.Size = New System.Drawing.Size(336, 48)
            Me.PromptLabel.TabIndex = 0
            '
            'DontShowThisAnymore
            '
            Me.DontShowThisAnymore.Location = New System.Drawing.Point(12, 68)
            Me.DontShowThisAnymore.Name = "DontShowThisAnymore"
            Me.DontShowThisAnymore.Size = New System.Drawing.Size(336, 24)
            Me.DontShowThisAnymore.TabIndex = 1
            Me.DontShowThisAnymore.Text = "Don't show this anymore"
            '
            'OkButton
            '
            Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.OkButton.Location = New System.Drawing.Point(192, 100)
            Me.OkButton.Name = "OkButton"
            Me.OkButton.TabIndex = 2
            Me.OkButton.Text = "OK"
            '
            'CancelDialogButton
            '
            Me.CancelDialogButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.CancelDialogButton.Location = New System.Drawing.Point(273, 100)
            Me.CancelDialogButton.Name = "CancelDialogButton"
            Me.CancelDialogButton.TabIndex = 3
            Me.CancelDialogButton.Text = "Cancel"
            '
            'ManageStringsPrompt
            '
            Me.AcceptButton = Me.OkButton
            Me.CancelButton = Me.CancelDialogButton
            Me.ClientSize = New System.Drawing.Size(360, 135)
            Me.Controls.Add(Me.PromptLabel)
            Me.Controls.Add(Me.DontShowThisAnymore)
            Me.Controls.Add(Me.OkButton)
            Me.Controls.Add(Me.CancelDialogButton)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ManageStringsPrompt"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "AutoComplete"
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
