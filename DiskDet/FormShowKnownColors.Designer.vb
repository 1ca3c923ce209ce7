Partial Class FormShowKnownColors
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

    Friend WithEvents LV1 As System.Windows.Forms.ListView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LV1 = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'LV1
        '
        Me.LV1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV1.Name = "LV1"
        Me.LV1.TabIndex = 0
        Me.LV1.View = System.Windows.Forms.View.List
        '
        'FormShowKnownColors
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LV1})
        Me.Name = "FormShowKnownColors"
        Me.Text = "Known Colors"
        Me.ResumeLayout(False)

    End Sub

End Class
