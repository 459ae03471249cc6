Namespace Design

    ''' <summary>
    ''' Shows the evaluation information.
    ''' </summary>
    Friend Class NagScreenDialog
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Text comes from the EvaluationInfo resource; OkButton is both accept and cancel button,
        ''' so Enter and Escape both close with OK.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeComponent()
            Me.InfoLabel.Text = Res.GetString("EvaluationInfo")
        End Sub

        Friend WithEvents InfoLabel As System.Windows.Forms.Label
        Friend WithEvents OkButton As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.InfoLabel = New System.Windows.Forms.Label
            Me.OkButton = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'InfoLabel
            '
            Me.InfoLabel.Location = New System.Drawing.Point(12, 12)
            Me.InfoLabel.Name = "InfoLabel"
            Me.InfoLabel.Size = New System.Drawing.Size(336, 64)
            Me.InfoLabel.TabIndex = 0
            '
            'OkButton
            '
            Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.OkButton.Location = New System.Drawing.Point(273, 84)
            Me.OkButton.Name = "OkButton"
            Me.OkButton.TabIndex = 1
            Me.OkButton.Text = "OK"
            '
            'NagScreenDialog
            '
            Me.AcceptButton = Me.OkButton
            Me.CancelButton = Me.OkButton
            Me.ClientSize = New System.Drawing.Size(360, 119)
            Me.Controls.Add(Me.InfoLabel)
            Me.Controls.Add(Me.OkButton)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "NagScreenDialog"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Evaluation Info"
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
