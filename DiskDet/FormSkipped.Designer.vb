Partial Class FormSkipped
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtSkipped As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtSkipped = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtSkipped
        '
        Me.txtSkipped.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSkipped.Multiline = True
        Me.txtSkipped.Name = "txtSkipped"
        Me.txtSkipped.ReadOnly = True
        Me.txtSkipped.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSkipped.TabIndex = 0
        Me.txtSkipped.Text = ""
        Me.txtSkipped.WordWrap = False
        '
        'FormSkipped
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 300)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtSkipped})
        Me.Name = "FormSkipped"
        Me.Text = "Skipped Directories and Files"
        Me.ResumeLayout(False)

    End Sub

End Class
