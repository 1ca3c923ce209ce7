Partial Class FormLegend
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

    Friend WithEvents pbL01 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL01 As System.Windows.Forms.Label
    Friend WithEvents pbL02 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL02 As System.Windows.Forms.Label
    Friend WithEvents pbL03 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL03 As System.Windows.Forms.Label
    Friend WithEvents pbL04 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL04 As System.Windows.Forms.Label
    Friend WithEvents pbL05 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL05 As System.Windows.Forms.Label
    Friend WithEvents pbErr As System.Windows.Forms.PictureBox
    Friend WithEvents lblErr As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pbL01 = New System.Windows.Forms.PictureBox
        Me.lblL01 = New System.Windows.Forms.Label
        Me.pbL02 = New System.Windows.Forms.PictureBox
        Me.lblL02 = New System.Windows.Forms.Label
        Me.pbL03 = New System.Windows.Forms.PictureBox
        Me.lblL03 = New System.Windows.Forms.Label
        Me.pbL04 = New System.Windows.Forms.PictureBox
        Me.lblL04 = New System.Windows.Forms.Label
        Me.pbL05 = New System.Windows.Forms.PictureBox
        Me.lblL05 = New System.Windows.Forms.Label
        Me.pbErr = New System.Windows.Forms.PictureBox
        Me.lblErr = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'pbL01
        '
        Me.pbL01.Location = New System.Drawing.Point(16, 16)
        Me.pbL01.Name = "pbL01"
        Me.pbL01.Size = New System.Drawing.Size(16, 16)
        Me.pbL01.TabIndex = 0
        Me.pbL01.TabStop = False
        '
        'lblL01
        '
        Me.lblL01.Location = New System.Drawing.Point(40, 16)
        Me.lblL01.Name = "lblL01"
        Me.lblL01.Size = New System.Drawing.Size(176, 16)
        Me.lblL01.TabIndex = 1
        '
        'pbL02
        '
        Me.pbL02.Location = New System.Drawing.Point(16, 40)
        Me.pbL02.Name = "pbL02"
        Me.pbL02.Size = New System.Drawing.Size(16, 16)
        Me.pbL02.TabIndex = 2
        Me.pbL02.TabStop = False
        '
        'lblL02
        '
        Me.lblL02.Location = New System.Drawing.Point(40, 40)
        Me.lblL02.Name = "lblL02"
        Me.lblL02.Size = New System.Drawing.Size(176, 16)
        Me.lblL02.TabIndex = 3
        '
        'pbL03
        '
        Me.pbL03.Location = New System.Drawing.Point(16, 64)
        Me.pbL03.Name = "pbL03"
        Me.pbL03.Size = New System.Drawing.Size(16, 16)
        Me.pbL03.TabIndex = 4
        Me.pbL03.TabStop = False
        '
        'lblL03
        '
        Me.lblL03.Location = New System.Drawing.Point(40, 64)
        Me.lblL03.Name = "lblL03"
        Me.lblL03.Size = New System.Drawing.Size(176, 16)
        Me.lblL03.TabIndex = 5
        '
        'pbL04
        '
        Me.pbL04.Location = New System.Drawing.Point(16, 88)
        Me.pbL04.Name = "pbL04"
        Me.pbL04.Size = New System.Drawing.Size(16, 16)
        Me.pbL04.TabIndex = 6
        Me.pbL04.TabStop = False
        '
        'lblL04
        '
        Me.lblL04.Location = New System.Drawing.Point(40, 88)
        Me.lblL04.Name = "lblL04"
        Me.lblL04.Size = New System.Drawing.Size(176, 16)
        Me.lblL04.TabIndex = 7
        '
        'pbL05
        '
        Me.pbL05.Location = New System.Drawing.Point(16, 112)
        Me.pbL05.Name = "pbL05"
        Me.pbL05.Size = New System.Drawing.Size(16, 16)
        Me.pbL05.TabIndex = 8
        Me.pbL05.TabStop = False
        '
        'lblL05
        '
        Me.lblL05.Location = New System.Drawing.Point(40, 112)
        Me.lblL05.Name = "lblL05"
        Me.lblL05.Size = New System.Drawing.Size(176, 16)
        Me.lblL05.TabIndex = 9
        '
        'pbErr
        '
        Me.pbErr.Location = New System.Drawing.Point(16, 136)
        Me.pbErr.Name = "pbErr"
        Me.pbErr.Size = New System.Drawing.Size(16, 16)
        Me.pbErr.TabIndex = 10
        Me.pbErr.TabStop = False
        '
        'lblErr
        '
        Me.lblErr.Location = New System.Drawing.Point(40, 136)
        Me.lblErr.Name = "lblErr"
        Me.lblErr.Size = New System.Drawing.Size(176, 16)
        Me.lblErr.TabIndex = 11
        Me.lblErr.Text = "Some entries could not be read"
        '
        'FormLegend
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(232, 168)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pbL01, Me.lblL01, Me.pbL02, Me.lblL02, Me.pbL03, Me.lblL03, Me.pbL04, Me.lblL04, Me.pbL05, Me.lblL05, Me.pbErr, Me.lblErr})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormLegend"
        Me.Text = "Legend"
        Me.ResumeLayout(False)

    End Sub

End Class
