Partial Class FormLargeFiles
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
    Friend WithEvents PanTop As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRootDir As System.Windows.Forms.TextBox
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents PanLV As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HP1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormLargeFiles))
        Me.LV1 = New System.Windows.Forms.ListView
        Me.PanTop = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRootDir = New System.Windows.Forms.TextBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.PanLV = New System.Windows.Forms.Panel
        Me.HP1 = New System.Windows.Forms.HelpProvider
        Me.PanTop.SuspendLayout()
        Me.PanLV.SuspendLayout()
        Me.SuspendLayout()
        '
        'LV1
        '
        Me.LV1.Location = New System.Drawing.Point(32, 48)
        Me.LV1.Name = "LV1"
        Me.LV1.TabIndex = 1
        '
        'PanTop
        '
        Me.PanTop.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.Label1, Me.txtRootDir})
        Me.PanTop.Location = New System.Drawing.Point(8, 8)
        Me.PanTop.Name = "PanTop"
        Me.PanTop.Size = New System.Drawing.Size(728, 48)
        Me.PanTop.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(528, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 32)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Click a heading to sort ascending or descending."
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Root Dir:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRootDir
        '
        Me.txtRootDir.Location = New System.Drawing.Point(72, 8)
        Me.txtRootDir.MaxLength = 256
        Me.txtRootDir.Name = "txtRootDir"
        Me.txtRootDir.ReadOnly = True
        Me.txtRootDir.Size = New System.Drawing.Size(424, 20)
        Me.txtRootDir.TabIndex = 10
        Me.txtRootDir.Text = ""
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(200, 408)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(136, 23)
        Me.lblMsg.TabIndex = 3
        '
        'PanLV
        '
        Me.PanLV.Controls.AddRange(New System.Windows.Forms.Control() {Me.LV1})
        Me.PanLV.Location = New System.Drawing.Point(264, 128)
        Me.PanLV.Name = "PanLV"
        Me.PanLV.Size = New System.Drawing.Size(200, 176)
        Me.PanLV.TabIndex = 4
        '
        'FormLargeFiles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(752, 454)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanLV, Me.lblMsg, Me.PanTop})
        Me.HelpButton = True
        Me.HP1.SetHelpKeyword(Me, "RefLargeFiles.htm")
        Me.HP1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormLargeFiles"
        Me.HP1.SetShowHelp(Me, True)
        Me.Text = "Large Files"
        Me.PanTop.ResumeLayout(False)
        Me.PanLV.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
