Partial Class FormSets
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

    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnSelColor As System.Windows.Forms.Button
    Friend WithEvents TT1 As System.Windows.Forms.ToolTip
    Friend WithEvents CD1 As System.Windows.Forms.ColorDialog
    Friend WithEvents HP1 As System.Windows.Forms.HelpProvider
    Friend WithEvents txtColor As System.Windows.Forms.TextBox
    Friend WithEvents txtNum As System.Windows.Forms.TextBox
    Friend WithEvents gbMult As System.Windows.Forms.GroupBox
    Friend WithEvents optBytes As System.Windows.Forms.RadioButton
    Friend WithEvents optTB As System.Windows.Forms.RadioButton
    Friend WithEvents optGB As System.Windows.Forms.RadioButton
    Friend WithEvents optMB As System.Windows.Forms.RadioButton
    Friend WithEvents optKB As System.Windows.Forms.RadioButton
    Friend WithEvents gbLevels As System.Windows.Forms.GroupBox
    Friend WithEvents pbL05 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL05 As System.Windows.Forms.Label
    Friend WithEvents pbL04 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL04 As System.Windows.Forms.Label
    Friend WithEvents pbL03 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL03 As System.Windows.Forms.Label
    Friend WithEvents pbL02 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL02 As System.Windows.Forms.Label
    Friend WithEvents pbL01 As System.Windows.Forms.PictureBox
    Friend WithEvents lblL01 As System.Windows.Forms.Label
    Friend WithEvents optL5 As System.Windows.Forms.RadioButton
    Friend WithEvents optL4 As System.Windows.Forms.RadioButton
    Friend WithEvents optL3 As System.Windows.Forms.RadioButton
    Friend WithEvents optL2 As System.Windows.Forms.RadioButton
    Friend WithEvents optL1 As System.Windows.Forms.RadioButton
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents gbPiePalette As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents pbP10 As System.Windows.Forms.PictureBox
    Friend WithEvents optP10 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP09 As System.Windows.Forms.PictureBox
    Friend WithEvents optP09 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP08 As System.Windows.Forms.PictureBox
    Friend WithEvents optP08 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP07 As System.Windows.Forms.PictureBox
    Friend WithEvents optP07 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP06 As System.Windows.Forms.PictureBox
    Friend WithEvents optP06 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP05 As System.Windows.Forms.PictureBox
    Friend WithEvents optP05 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP04 As System.Windows.Forms.PictureBox
    Friend WithEvents optP04 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP03 As System.Windows.Forms.PictureBox
    Friend WithEvents optP03 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP02 As System.Windows.Forms.PictureBox
    Friend WithEvents optP02 As System.Windows.Forms.RadioButton
    Friend WithEvents pbP01 As System.Windows.Forms.PictureBox
    Friend WithEvents optP01 As System.Windows.Forms.RadioButton
    Friend WithEvents gbColors As System.Windows.Forms.GroupBox
    Friend WithEvents lblMaxLargeFiles As System.Windows.Forms.Label
    Friend WithEvents txtMaxLargeFiles As System.Windows.Forms.TextBox
    Friend WithEvents lblRootDir As System.Windows.Forms.Label
    Friend WithEvents txtRootDir As System.Windows.Forms.TextBox
    Friend WithEvents btnBrzRootDir As System.Windows.Forms.Button
    Friend WithEvents Perm5 As System.Windows.Forms.TextBox
    Friend WithEvents Perm4 As System.Windows.Forms.TextBox
    Friend WithEvents Perm3 As System.Windows.Forms.TextBox
    Friend WithEvents Perm2 As System.Windows.Forms.TextBox
    Friend WithEvents Perm1 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents FBD1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnProductEnableSet As System.Windows.Forms.Button
    Friend WithEvents btnShowKnown As System.Windows.Forms.Button
    Friend WithEvents Temp3 As System.Windows.Forms.TextBox
    Friend WithEvents Temp2 As System.Windows.Forms.TextBox
    Friend WithEvents Temp1 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormSets))
        Me.btnChange = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnSelColor = New System.Windows.Forms.Button
        Me.TT1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CD1 = New System.Windows.Forms.ColorDialog
        Me.HP1 = New System.Windows.Forms.HelpProvider
        Me.txtColor = New System.Windows.Forms.TextBox
        Me.txtNum = New System.Windows.Forms.TextBox
        Me.gbMult = New System.Windows.Forms.GroupBox
        Me.optBytes = New System.Windows.Forms.RadioButton
        Me.optTB = New System.Windows.Forms.RadioButton
        Me.optGB = New System.Windows.Forms.RadioButton
        Me.optMB = New System.Windows.Forms.RadioButton
        Me.optKB = New System.Windows.Forms.RadioButton
        Me.gbLevels = New System.Windows.Forms.GroupBox
        Me.pbL05 = New System.Windows.Forms.PictureBox
        Me.lblL05 = New System.Windows.Forms.Label
        Me.pbL04 = New System.Windows.Forms.PictureBox
        Me.lblL04 = New System.Windows.Forms.Label
        Me.pbL03 = New System.Windows.Forms.PictureBox
        Me.lblL03 = New System.Windows.Forms.Label
        Me.pbL02 = New System.Windows.Forms.PictureBox
        Me.lblL02 = New System.Windows.Forms.Label
        Me.pbL01 = New System.Windows.Forms.PictureBox
        Me.lblL01 = New System.Windows.Forms.Label
        Me.optL5 = New System.Windows.Forms.RadioButton
        Me.optL4 = New System.Windows.Forms.RadioButton
        Me.optL3 = New System.Windows.Forms.RadioButton
        Me.optL2 = New System.Windows.Forms.RadioButton
        Me.optL1 = New System.Windows.Forms.RadioButton
        Me.txtMaxLargeFiles = New System.Windows.Forms.TextBox
        Me.txtRootDir = New System.Windows.Forms.TextBox
        Me.btnBrzRootDir = New System.Windows.Forms.Button
        Me.Perm5 = New System.Windows.Forms.TextBox
        Me.Perm4 = New System.Windows.Forms.TextBox
        Me.Perm3 = New System.Windows.Forms.TextBox
        Me.Perm2 = New System.Windows.Forms.TextBox
        Me.Perm1 = New System.Windows.Forms.TextBox
        Me.gbPiePalette = New System.Windows.Forms.GroupBox
        Me.pbP10 = New System.Windows.Forms.PictureBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.optP10 = New System.Windows.Forms.RadioButton
        Me.pbP09 = New System.Windows.Forms.PictureBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.optP09 = New System.Windows.Forms.RadioButton
        Me.pbP08 = New System.Windows.Forms.PictureBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.optP08 = New System.Windows.Forms.RadioButton
        Me.pbP07 = New System.Windows.Forms.PictureBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.optP07 = New System.Windows.Forms.RadioButton
        Me.pbP06 = New System.Windows.Forms.PictureBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.optP06 = New System.Windows.Forms.RadioButton
        Me.pbP05 = New System.Windows.Forms.PictureBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.optP05 = New System.Windows.Forms.RadioButton
        Me.pbP04 = New System.Windows.Forms.PictureBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.optP04 = New System.Windows.Forms.RadioButton
        Me.pbP03 = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.optP03 = New System.Windows.Forms.RadioButton
        Me.pbP02 = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.optP02 = New System.Windows.Forms.RadioButton
        Me.pbP01 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.optP01 = New System.Windows.Forms.RadioButton
        Me.btnShowKnown = New System.Windows.Forms.Button
        Me.btnProductEnableSet = New System.Windows.Forms.Button
        Me.lblColor = New System.Windows.Forms.Label
        Me.lblSize = New System.Windows.Forms.Label
        Me.lblMsg = New System.Windows.Forms.Label
        Me.gbColors = New System.Windows.Forms.GroupBox
        Me.lblMaxLargeFiles = New System.Windows.Forms.Label
        Me.lblRootDir = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog
        Me.Temp3 = New System.Windows.Forms.TextBox
        Me.Temp2 = New System.Windows.Forms.TextBox
        Me.Temp1 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.gbMult.SuspendLayout()
        Me.gbLevels.SuspendLayout()
        Me.gbPiePalette.SuspendLayout()
        Me.gbColors.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnChange
        '
        Me.HP1.SetHelpKeyword(Me.btnChange, "RefSettings.htm#Change")
        Me.HP1.SetHelpNavigator(Me.btnChange, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnChange.Location = New System.Drawing.Point(168, 216)
        Me.btnChange.Name = "btnChange"
        Me.HP1.SetShowHelp(Me.btnChange, True)
        Me.btnChange.TabIndex = 6
        Me.btnChange.Text = "Change"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(456, 40)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Click on the Legend Level or Pie Chart Color you wish to change, make your change" & _
            "s and click Change. When you are finished, click Save to save your changes. Pres" & _
            "s F1 for additional information."
        '
        'btnSave
        '
        Me.HP1.SetHelpKeyword(Me.btnSave, "RefSettings.htm#Save")
        Me.HP1.SetHelpNavigator(Me.btnSave, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnSave.Location = New System.Drawing.Point(8, 8)
        Me.btnSave.Name = "btnSave"
        Me.HP1.SetShowHelp(Me.btnSave, True)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "Save"
        '
        'btnSelColor
        '
        Me.HP1.SetHelpKeyword(Me.btnSelColor, "RefSettings.htm#Select")
        Me.HP1.SetHelpNavigator(Me.btnSelColor, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnSelColor.Location = New System.Drawing.Point(384, 160)
        Me.btnSelColor.Name = "btnSelColor"
        Me.HP1.SetShowHelp(Me.btnSelColor, True)
        Me.btnSelColor.Size = New System.Drawing.Size(80, 23)
        Me.btnSelColor.TabIndex = 4
        Me.btnSelColor.Text = "Select"
        '
        'CD1
        '
        Me.CD1.AnyColor = True
        Me.CD1.FullOpen = True
        '
        'txtColor
        '
        Me.HP1.SetHelpKeyword(Me.txtColor, "RefSettings.htm#Color")
        Me.HP1.SetHelpNavigator(Me.txtColor, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtColor.Location = New System.Drawing.Point(208, 160)
        Me.txtColor.MaxLength = 64
        Me.txtColor.Name = "txtColor"
        Me.HP1.SetShowHelp(Me.txtColor, True)
        Me.txtColor.Size = New System.Drawing.Size(160, 20)
        Me.txtColor.TabIndex = 3
        Me.txtColor.Text = ""
        '
        'txtNum
        '
        Me.HP1.SetHelpKeyword(Me.txtNum, "RefSettings.htm#Size")
        Me.HP1.SetHelpNavigator(Me.txtNum, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtNum.Location = New System.Drawing.Point(208, 104)
        Me.txtNum.MaxLength = 5
        Me.txtNum.Name = "txtNum"
        Me.HP1.SetShowHelp(Me.txtNum, True)
        Me.txtNum.Size = New System.Drawing.Size(48, 20)
        Me.txtNum.TabIndex = 1
        Me.txtNum.Text = ""
        '
        'gbMult
        '
        Me.gbMult.Controls.Add(Me.optBytes)
        Me.gbMult.Controls.Add(Me.optTB)
        Me.gbMult.Controls.Add(Me.optGB)
        Me.gbMult.Controls.Add(Me.optMB)
        Me.gbMult.Controls.Add(Me.optKB)
        Me.HP1.SetHelpKeyword(Me.gbMult, "RefSettings.htm#Size")
        Me.HP1.SetHelpNavigator(Me.gbMult, System.Windows.Forms.HelpNavigator.Topic)
        Me.gbMult.Location = New System.Drawing.Point(272, 88)
        Me.gbMult.Name = "gbMult"
        Me.HP1.SetShowHelp(Me.gbMult, True)
        Me.gbMult.Size = New System.Drawing.Size(200, 64)
        Me.gbMult.TabIndex = 2
        Me.gbMult.TabStop = False
        '
        'optBytes
        '
        Me.optBytes.Location = New System.Drawing.Point(8, 16)
        Me.optBytes.Name = "optBytes"
        Me.optBytes.Size = New System.Drawing.Size(56, 16)
        Me.optBytes.TabIndex = 0
        Me.optBytes.Text = "bytes"
        '
        'optTB
        '
        Me.optTB.Location = New System.Drawing.Point(144, 16)
        Me.optTB.Name = "optTB"
        Me.optTB.Size = New System.Drawing.Size(40, 16)
        Me.optTB.TabIndex = 4
        Me.optTB.Text = "TB"
        '
        'optGB
        '
        Me.optGB.Location = New System.Drawing.Point(80, 40)
        Me.optGB.Name = "optGB"
        Me.optGB.Size = New System.Drawing.Size(40, 16)
        Me.optGB.TabIndex = 3
        Me.optGB.Text = "GB"
        '
        'optMB
        '
        Me.optMB.Location = New System.Drawing.Point(80, 16)
        Me.optMB.Name = "optMB"
        Me.optMB.Size = New System.Drawing.Size(40, 16)
        Me.optMB.TabIndex = 2
        Me.optMB.Text = "MB"
        '
        'optKB
        '
        Me.optKB.Location = New System.Drawing.Point(8, 40)
        Me.optKB.Name = "optKB"
        Me.optKB.Size = New System.Drawing.Size(40, 16)
        Me.optKB.TabIndex = 1
        Me.optKB.Text = "KB"
        '
        'gbLevels
        '
        Me.gbLevels.Controls.Add(Me.pbL05)
        Me.gbLevels.Controls.Add(Me.lblL05)
        Me.gbLevels.Controls.Add(Me.pbL04)
        Me.gbLevels.Controls.Add(Me.lblL04)
        Me.gbLevels.Controls.Add(Me.pbL03)
        Me.gbLevels.Controls.Add(Me.lblL03)
        Me.gbLevels.Controls.Add(Me.pbL02)
        Me.gbLevels.Controls.Add(Me.lblL02)
        Me.gbLevels.Controls.Add(Me.pbL01)
        Me.gbLevels.Controls.Add(Me.lblL01)
        Me.gbLevels.Controls.Add(Me.optL5)
        Me.gbLevels.Controls.Add(Me.optL4)
        Me.gbLevels.Controls.Add(Me.optL3)
        Me.gbLevels.Controls.Add(Me.optL2)
        Me.gbLevels.Controls.Add(Me.optL1)
        Me.HP1.SetHelpKeyword(Me.gbLevels, "RefSettings.htm#Levels")
        Me.HP1.SetHelpNavigator(Me.gbLevels, System.Windows.Forms.HelpNavigator.Topic)
        Me.gbLevels.Location = New System.Drawing.Point(16, 80)
        Me.gbLevels.Name = "gbLevels"
        Me.HP1.SetShowHelp(Me.gbLevels, True)
        Me.gbLevels.Size = New System.Drawing.Size(128, 176)
        Me.gbLevels.TabIndex = 0
        Me.gbLevels.TabStop = False
        Me.gbLevels.Text = "Legend Levels"
        '
        'pbL05
        '
        Me.pbL05.Location = New System.Drawing.Point(104, 152)
        Me.pbL05.Name = "pbL05"
        Me.pbL05.Size = New System.Drawing.Size(16, 16)
        Me.pbL05.TabIndex = 19
        Me.pbL05.TabStop = False
        '
        'lblL05
        '
        Me.lblL05.Location = New System.Drawing.Point(32, 152)
        Me.lblL05.Name = "lblL05"
        Me.lblL05.Size = New System.Drawing.Size(64, 16)
        Me.lblL05.TabIndex = 18
        Me.lblL05.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbL04
        '
        Me.pbL04.Location = New System.Drawing.Point(104, 120)
        Me.pbL04.Name = "pbL04"
        Me.pbL04.Size = New System.Drawing.Size(16, 16)
        Me.pbL04.TabIndex = 17
        Me.pbL04.TabStop = False
        '
        'lblL04
        '
        Me.lblL04.Location = New System.Drawing.Point(32, 120)
        Me.lblL04.Name = "lblL04"
        Me.lblL04.Size = New System.Drawing.Size(64, 16)
        Me.lblL04.TabIndex = 16
        Me.lblL04.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbL03
        '
        Me.pbL03.Location = New System.Drawing.Point(104, 88)
        Me.pbL03.Name = "pbL03"
        Me.pbL03.Size = New System.Drawing.Size(16, 16)
        Me.pbL03.TabIndex = 15
        Me.pbL03.TabStop = False
        '
        'lblL03
        '
        Me.lblL03.Location = New System.Drawing.Point(32, 88)
        Me.lblL03.Name = "lblL03"
        Me.lblL03.Size = New System.Drawing.Size(64, 16)
        Me.lblL03.TabIndex = 14
        Me.lblL03.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbL02
        '
        Me.pbL02.Location = New System.Drawing.Point(104, 56)
        Me.pbL02.Name = "pbL02"
        Me.pbL02.Size = New System.Drawing.Size(16, 16)
        Me.pbL02.TabIndex = 13
        Me.pbL02.TabStop = False
        '
        'lblL02
        '
        Me.lblL02.Location = New System.Drawing.Point(32, 56)
        Me.lblL02.Name = "lblL02"
        Me.lblL02.Size = New System.Drawing.Size(64, 16)
        Me.lblL02.TabIndex = 12
        Me.lblL02.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pbL01
        '
        Me.pbL01.Location = New System.Drawing.Point(104, 24)
        Me.pbL01.Name = "pbL01"
        Me.pbL01.Size = New System.Drawing.Size(16, 16)
        Me.pbL01.TabIndex = 11
        Me.pbL01.TabStop = False
        '
        'lblL01
        '
        Me.lblL01.Location = New System.Drawing.Point(32, 24)
        Me.lblL01.Name = "lblL01"
        Me.lblL01.Size = New System.Drawing.Size(64, 16)
        Me.lblL01.TabIndex = 10
        Me.lblL01.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optL5
        '
        Me.optL5.Location = New System.Drawing.Point(8, 152)
        Me.optL5.Name = "optL5"
        Me.optL5.Size = New System.Drawing.Size(16, 16)
        Me.optL5.TabIndex = 4
        '
        'optL4
        '
        Me.optL4.Location = New System.Drawing.Point(8, 120)
        Me.optL4.Name = "optL4"
        Me.optL4.Size = New System.Drawing.Size(16, 16)
        Me.optL4.TabIndex = 3
        '
        'optL3
        '
        Me.optL3.Location = New System.Drawing.Point(8, 88)
        Me.optL3.Name = "optL3"
        Me.optL3.Size = New System.Drawing.Size(16, 16)
        Me.optL3.TabIndex = 2
        '
        'optL2
        '
        Me.optL2.Location = New System.Drawing.Point(8, 56)
        Me.optL2.Name = "optL2"
        Me.optL2.Size = New System.Drawing.Size(16, 16)
        Me.optL2.TabIndex = 1
        '
        'optL1
        '
        Me.optL1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optL1.ImageIndex = 0
        Me.optL1.Location = New System.Drawing.Point(8, 24)
        Me.optL1.Name = "optL1"
        Me.optL1.Size = New System.Drawing.Size(16, 16)
        Me.optL1.TabIndex = 0
        '
        'txtMaxLargeFiles
        '
        Me.HP1.SetHelpKeyword(Me.txtMaxLargeFiles, "RefSettings.htm#MaxLargeFiles")
        Me.HP1.SetHelpNavigator(Me.txtMaxLargeFiles, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtMaxLargeFiles.Location = New System.Drawing.Point(120, 80)
        Me.txtMaxLargeFiles.MaxLength = 15
        Me.txtMaxLargeFiles.Name = "txtMaxLargeFiles"
        Me.HP1.SetShowHelp(Me.txtMaxLargeFiles, True)
        Me.txtMaxLargeFiles.Size = New System.Drawing.Size(80, 20)
        Me.txtMaxLargeFiles.TabIndex = 2
        Me.txtMaxLargeFiles.Text = ""
        '
        'txtRootDir
        '
        Me.HP1.SetHelpKeyword(Me.txtRootDir, "RefSettings.htm#RootDir")
        Me.HP1.SetHelpNavigator(Me.txtRootDir, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtRootDir.Location = New System.Drawing.Point(120, 48)
        Me.txtRootDir.MaxLength = 256
        Me.txtRootDir.Name = "txtRootDir"
        Me.HP1.SetShowHelp(Me.txtRootDir, True)
        Me.txtRootDir.Size = New System.Drawing.Size(368, 20)
        Me.txtRootDir.TabIndex = 0
        Me.txtRootDir.Text = ""
        '
        'btnBrzRootDir
        '
        Me.HP1.SetHelpKeyword(Me.btnBrzRootDir, "RefSettings.htm#BrzRootDir")
        Me.HP1.SetHelpNavigator(Me.btnBrzRootDir, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnBrzRootDir.Location = New System.Drawing.Point(496, 48)
        Me.btnBrzRootDir.Name = "btnBrzRootDir"
        Me.HP1.SetShowHelp(Me.btnBrzRootDir, True)
        Me.btnBrzRootDir.TabIndex = 1
        Me.btnBrzRootDir.Text = "Browse"
        '
        'Perm5
        '
        Me.HP1.SetHelpKeyword(Me.Perm5, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.Perm5, System.Windows.Forms.HelpNavigator.Topic)
        Me.Perm5.Location = New System.Drawing.Point(400, 520)
        Me.Perm5.MaxLength = 5
        Me.Perm5.Name = "Perm5"
        Me.HP1.SetShowHelp(Me.Perm5, True)
        Me.Perm5.Size = New System.Drawing.Size(64, 20)
        Me.Perm5.TabIndex = 7
        Me.Perm5.Text = ""
        '
        'Perm4
        '
        Me.HP1.SetHelpKeyword(Me.Perm4, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.Perm4, System.Windows.Forms.HelpNavigator.Topic)
        Me.Perm4.Location = New System.Drawing.Point(328, 520)
        Me.Perm4.MaxLength = 5
        Me.Perm4.Name = "Perm4"
        Me.HP1.SetShowHelp(Me.Perm4, True)
        Me.Perm4.Size = New System.Drawing.Size(64, 20)
        Me.Perm4.TabIndex = 6
        Me.Perm4.Text = ""
        '
        'Perm3
        '
        Me.HP1.SetHelpKeyword(Me.Perm3, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.Perm3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Perm3.Location = New System.Drawing.Point(256, 520)
        Me.Perm3.MaxLength = 5
        Me.Perm3.Name = "Perm3"
        Me.HP1.SetShowHelp(Me.Perm3, True)
        Me.Perm3.Size = New System.Drawing.Size(64, 20)
        Me.Perm3.TabIndex = 5
        Me.Perm3.Text = ""
        '
        'Perm2
        '
        Me.HP1.SetHelpKeyword(Me.Perm2, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.Perm2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Perm2.Location = New System.Drawing.Point(184, 520)
        Me.Perm2.MaxLength = 5
        Me.Perm2.Name = "Perm2"
        Me.HP1.SetShowHelp(Me.Perm2, True)
        Me.Perm2.Size = New System.Drawing.Size(64, 20)
        Me.Perm2.TabIndex = 4
        Me.Perm2.Text = ""
        '
        'Perm1
        '
        Me.HP1.SetHelpKeyword(Me.Perm1, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.Perm1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Perm1.Location = New System.Drawing.Point(112, 520)
        Me.Perm1.MaxLength = 5
        Me.Perm1.Name = "Perm1"
        Me.HP1.SetShowHelp(Me.Perm1, True)
        Me.Perm1.Size = New System.Drawing.Size(64, 20)
        Me.Perm1.TabIndex = 3
        Me.Perm1.Text = ""
        '
        'gbPiePalette
        '
        Me.gbPiePalette.Controls.Add(Me.pbP10)
        Me.gbPiePalette.Controls.Add(Me.Label7)
        Me.gbPiePalette.Controls.Add(Me.optP10)
        Me.gbPiePalette.Controls.Add(Me.pbP09)
        Me.gbPiePalette.Controls.Add(Me.Label8)
        Me.gbPiePalette.Controls.Add(Me.optP09)
        Me.gbPiePalette.Controls.Add(Me.pbP08)
        Me.gbPiePalette.Controls.Add(Me.Label9)
        Me.gbPiePalette.Controls.Add(Me.optP08)
        Me.gbPiePalette.Controls.Add(Me.pbP07)
        Me.gbPiePalette.Controls.Add(Me.Label10)
        Me.gbPiePalette.Controls.Add(Me.optP07)
        Me.gbPiePalette.Controls.Add(Me.pbP06)
        Me.gbPiePalette.Controls.Add(Me.Label11)
        Me.gbPiePalette.Controls.Add(Me.optP06)
        Me.gbPiePalette.Controls.Add(Me.pbP05)
        Me.gbPiePalette.Controls.Add(Me.Label6)
        Me.gbPiePalette.Controls.Add(Me.optP05)
        Me.gbPiePalette.Controls.Add(Me.pbP04)
        Me.gbPiePalette.Controls.Add(Me.Label5)
        Me.gbPiePalette.Controls.Add(Me.optP04)
        Me.gbPiePalette.Controls.Add(Me.pbP03)
        Me.gbPiePalette.Controls.Add(Me.Label4)
        Me.gbPiePalette.Controls.Add(Me.optP03)
        Me.gbPiePalette.Controls.Add(Me.pbP02)
        Me.gbPiePalette.Controls.Add(Me.Label3)
        Me.gbPiePalette.Controls.Add(Me.optP02)
        Me.gbPiePalette.Controls.Add(Me.pbP01)
        Me.gbPiePalette.Controls.Add(Me.Label2)
        Me.gbPiePalette.Controls.Add(Me.optP01)
        Me.HP1.SetHelpKeyword(Me.gbPiePalette, "RefSettings.htm#PieChartColors")
        Me.HP1.SetHelpNavigator(Me.gbPiePalette, System.Windows.Forms.HelpNavigator.Topic)
        Me.gbPiePalette.Location = New System.Drawing.Point(16, 272)
        Me.gbPiePalette.Name = "gbPiePalette"
        Me.HP1.SetShowHelp(Me.gbPiePalette, True)
        Me.gbPiePalette.Size = New System.Drawing.Size(448, 88)
        Me.gbPiePalette.TabIndex = 7
        Me.gbPiePalette.TabStop = False
        Me.gbPiePalette.Text = "Pie Chart Colors"
        '
        'pbP10
        '
        Me.pbP10.Location = New System.Drawing.Point(416, 56)
        Me.pbP10.Name = "pbP10"
        Me.pbP10.Size = New System.Drawing.Size(16, 16)
        Me.pbP10.TabIndex = 41
        Me.pbP10.TabStop = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(384, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 16)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "10th"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP10
        '
        Me.optP10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP10.ImageIndex = 0
        Me.optP10.Location = New System.Drawing.Point(360, 56)
        Me.optP10.Name = "optP10"
        Me.optP10.Size = New System.Drawing.Size(16, 16)
        Me.optP10.TabIndex = 9
        '
        'pbP09
        '
        Me.pbP09.Location = New System.Drawing.Point(328, 56)
        Me.pbP09.Name = "pbP09"
        Me.pbP09.Size = New System.Drawing.Size(16, 16)
        Me.pbP09.TabIndex = 38
        Me.pbP09.TabStop = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(296, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 16)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "9th"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP09
        '
        Me.optP09.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP09.ImageIndex = 0
        Me.optP09.Location = New System.Drawing.Point(272, 56)
        Me.optP09.Name = "optP09"
        Me.optP09.Size = New System.Drawing.Size(16, 16)
        Me.optP09.TabIndex = 8
        '
        'pbP08
        '
        Me.pbP08.Location = New System.Drawing.Point(240, 56)
        Me.pbP08.Name = "pbP08"
        Me.pbP08.Size = New System.Drawing.Size(16, 16)
        Me.pbP08.TabIndex = 35
        Me.pbP08.TabStop = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(208, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(24, 16)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "8th"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP08
        '
        Me.optP08.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP08.ImageIndex = 0
        Me.optP08.Location = New System.Drawing.Point(184, 56)
        Me.optP08.Name = "optP08"
        Me.optP08.Size = New System.Drawing.Size(16, 16)
        Me.optP08.TabIndex = 7
        '
        'pbP07
        '
        Me.pbP07.Location = New System.Drawing.Point(152, 56)
        Me.pbP07.Name = "pbP07"
        Me.pbP07.Size = New System.Drawing.Size(16, 16)
        Me.pbP07.TabIndex = 32
        Me.pbP07.TabStop = False
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(120, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 16)
        Me.Label10.TabIndex = 31
        Me.Label10.Text = "7th"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP07
        '
        Me.optP07.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP07.ImageIndex = 0
        Me.optP07.Location = New System.Drawing.Point(96, 56)
        Me.optP07.Name = "optP07"
        Me.optP07.Size = New System.Drawing.Size(16, 16)
        Me.optP07.TabIndex = 6
        '
        'pbP06
        '
        Me.pbP06.Location = New System.Drawing.Point(64, 56)
        Me.pbP06.Name = "pbP06"
        Me.pbP06.Size = New System.Drawing.Size(16, 16)
        Me.pbP06.TabIndex = 29
        Me.pbP06.TabStop = False
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(32, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 16)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "6th"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP06
        '
        Me.optP06.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP06.ImageIndex = 0
        Me.optP06.Location = New System.Drawing.Point(8, 56)
        Me.optP06.Name = "optP06"
        Me.optP06.Size = New System.Drawing.Size(16, 16)
        Me.optP06.TabIndex = 5
        '
        'pbP05
        '
        Me.pbP05.Location = New System.Drawing.Point(416, 24)
        Me.pbP05.Name = "pbP05"
        Me.pbP05.Size = New System.Drawing.Size(16, 16)
        Me.pbP05.TabIndex = 26
        Me.pbP05.TabStop = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(384, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 16)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "5th"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP05
        '
        Me.optP05.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP05.ImageIndex = 0
        Me.optP05.Location = New System.Drawing.Point(360, 24)
        Me.optP05.Name = "optP05"
        Me.optP05.Size = New System.Drawing.Size(16, 16)
        Me.optP05.TabIndex = 4
        '
        'pbP04
        '
        Me.pbP04.Location = New System.Drawing.Point(328, 24)
        Me.pbP04.Name = "pbP04"
        Me.pbP04.Size = New System.Drawing.Size(16, 16)
        Me.pbP04.TabIndex = 23
        Me.pbP04.TabStop = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(296, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "4th"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP04
        '
        Me.optP04.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP04.ImageIndex = 0
        Me.optP04.Location = New System.Drawing.Point(272, 24)
        Me.optP04.Name = "optP04"
        Me.optP04.Size = New System.Drawing.Size(16, 16)
        Me.optP04.TabIndex = 3
        '
        'pbP03
        '
        Me.pbP03.Location = New System.Drawing.Point(240, 24)
        Me.pbP03.Name = "pbP03"
        Me.pbP03.Size = New System.Drawing.Size(16, 16)
        Me.pbP03.TabIndex = 20
        Me.pbP03.TabStop = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(208, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(24, 16)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "3rd"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP03
        '
        Me.optP03.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP03.ImageIndex = 0
        Me.optP03.Location = New System.Drawing.Point(184, 24)
        Me.optP03.Name = "optP03"
        Me.optP03.Size = New System.Drawing.Size(16, 16)
        Me.optP03.TabIndex = 2
        '
        'pbP02
        '
        Me.pbP02.Location = New System.Drawing.Point(152, 24)
        Me.pbP02.Name = "pbP02"
        Me.pbP02.Size = New System.Drawing.Size(16, 16)
        Me.pbP02.TabIndex = 17
        Me.pbP02.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(120, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "2nd"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP02
        '
        Me.optP02.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP02.ImageIndex = 0
        Me.optP02.Location = New System.Drawing.Point(96, 24)
        Me.optP02.Name = "optP02"
        Me.optP02.Size = New System.Drawing.Size(16, 16)
        Me.optP02.TabIndex = 1
        '
        'pbP01
        '
        Me.pbP01.Location = New System.Drawing.Point(64, 24)
        Me.pbP01.Name = "pbP01"
        Me.pbP01.Size = New System.Drawing.Size(16, 16)
        Me.pbP01.TabIndex = 14
        Me.pbP01.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(32, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "1st"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optP01
        '
        Me.optP01.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.optP01.ImageIndex = 0
        Me.optP01.Location = New System.Drawing.Point(8, 24)
        Me.optP01.Name = "optP01"
        Me.optP01.Size = New System.Drawing.Size(16, 16)
        Me.optP01.TabIndex = 0
        '
        'btnShowKnown
        '
        Me.HP1.SetHelpKeyword(Me.btnShowKnown, "RefSettings.htm#KnownColorList")
        Me.HP1.SetHelpNavigator(Me.btnShowKnown, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnShowKnown.Location = New System.Drawing.Point(384, 192)
        Me.btnShowKnown.Name = "btnShowKnown"
        Me.HP1.SetShowHelp(Me.btnShowKnown, True)
        Me.btnShowKnown.Size = New System.Drawing.Size(80, 32)
        Me.btnShowKnown.TabIndex = 5
        Me.btnShowKnown.Text = "Show Known Colors"
        '
        'btnProductEnableSet
        '
        Me.HP1.SetHelpKeyword(Me.btnProductEnableSet, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.btnProductEnableSet, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnProductEnableSet.Location = New System.Drawing.Point(480, 528)
        Me.btnProductEnableSet.Name = "btnProductEnableSet"
        Me.HP1.SetShowHelp(Me.btnProductEnableSet, True)
        Me.btnProductEnableSet.TabIndex = 8
        Me.btnProductEnableSet.Text = "Enable"
        '
        'lblColor
        '
        Me.lblColor.Location = New System.Drawing.Point(152, 160)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(40, 23)
        Me.lblColor.TabIndex = 20
        Me.lblColor.Text = "Color:"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSize
        '
        Me.lblSize.Location = New System.Drawing.Point(160, 104)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(32, 23)
        Me.lblSize.TabIndex = 19
        Me.lblSize.Text = "Size:"
        Me.lblSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(0, 600)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(600, 32)
        Me.lblMsg.TabIndex = 13
        '
        'gbColors
        '
        Me.gbColors.Controls.Add(Me.btnShowKnown)
        Me.gbColors.Controls.Add(Me.txtColor)
        Me.gbColors.Controls.Add(Me.gbPiePalette)
        Me.gbColors.Controls.Add(Me.gbLevels)
        Me.gbColors.Controls.Add(Me.btnChange)
        Me.gbColors.Controls.Add(Me.Label1)
        Me.gbColors.Controls.Add(Me.btnSelColor)
        Me.gbColors.Controls.Add(Me.lblColor)
        Me.gbColors.Controls.Add(Me.gbMult)
        Me.gbColors.Controls.Add(Me.txtNum)
        Me.gbColors.Controls.Add(Me.lblSize)
        Me.gbColors.Location = New System.Drawing.Point(8, 120)
        Me.gbColors.Name = "gbColors"
        Me.gbColors.Size = New System.Drawing.Size(488, 376)
        Me.gbColors.TabIndex = 24
        Me.gbColors.TabStop = False
        Me.gbColors.Text = "Legend and Pie Chart"
        '
        'lblMaxLargeFiles
        '
        Me.lblMaxLargeFiles.Location = New System.Drawing.Point(24, 80)
        Me.lblMaxLargeFiles.Name = "lblMaxLargeFiles"
        Me.lblMaxLargeFiles.Size = New System.Drawing.Size(88, 24)
        Me.lblMaxLargeFiles.TabIndex = 26
        Me.lblMaxLargeFiles.Text = "Max Large Files:"
        Me.lblMaxLargeFiles.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRootDir
        '
        Me.lblRootDir.Location = New System.Drawing.Point(56, 48)
        Me.lblRootDir.Name = "lblRootDir"
        Me.lblRootDir.Size = New System.Drawing.Size(56, 24)
        Me.lblRootDir.TabIndex = 29
        Me.lblRootDir.Text = "Root Dir:"
        Me.lblRootDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 520)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(96, 23)
        Me.Label22.TabIndex = 100
        Me.Label22.Text = "Product Key:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Temp3
        '
        Me.HP1.SetHelpKeyword(Me.Temp3, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.Temp3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Temp3.Location = New System.Drawing.Point(256, 552)
        Me.Temp3.MaxLength = 4
        Me.Temp3.Name = "Temp3"
        Me.HP1.SetShowHelp(Me.Temp3, True)
        Me.Temp3.Size = New System.Drawing.Size(64, 20)
        Me.Temp3.TabIndex = 103
        Me.Temp3.Text = ""
        '
        'Temp2
        '
        Me.HP1.SetHelpKeyword(Me.Temp2, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.Temp2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Temp2.Location = New System.Drawing.Point(184, 552)
        Me.Temp2.MaxLength = 4
        Me.Temp2.Name = "Temp2"
        Me.HP1.SetShowHelp(Me.Temp2, True)
        Me.Temp2.Size = New System.Drawing.Size(64, 20)
        Me.Temp2.TabIndex = 102
        Me.Temp2.Text = ""
        '
        'Temp1
        '
        Me.HP1.SetHelpKeyword(Me.Temp1, "RefSettings.htm#ProductKey")
        Me.HP1.SetHelpNavigator(Me.Temp1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Temp1.Location = New System.Drawing.Point(112, 552)
        Me.Temp1.MaxLength = 4
        Me.Temp1.Name = "Temp1"
        Me.HP1.SetShowHelp(Me.Temp1, True)
        Me.Temp1.Size = New System.Drawing.Size(64, 20)
        Me.Temp1.TabIndex = 101
        Me.Temp1.Text = ""
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 552)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(96, 23)
        Me.Label12.TabIndex = 104
        Me.Label12.Text = "Temporary Key:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FormSets
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(664, 638)
        Me.Controls.Add(Me.Temp3)
        Me.Controls.Add(Me.Temp2)
        Me.Controls.Add(Me.Temp1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.btnProductEnableSet)
        Me.Controls.Add(Me.Perm5)
        Me.Controls.Add(Me.Perm4)
        Me.Controls.Add(Me.Perm3)
        Me.Controls.Add(Me.Perm2)
        Me.Controls.Add(Me.Perm1)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.lblRootDir)
        Me.Controls.Add(Me.txtRootDir)
        Me.Controls.Add(Me.btnBrzRootDir)
        Me.Controls.Add(Me.lblMaxLargeFiles)
        Me.Controls.Add(Me.txtMaxLargeFiles)
        Me.Controls.Add(Me.gbColors)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.btnSave)
        Me.HP1.SetHelpKeyword(Me, "RefSettings.htm")
        Me.HP1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormSets"
        Me.HP1.SetShowHelp(Me, True)
        Me.Text = "Settings"
        Me.gbMult.ResumeLayout(False)
        Me.gbLevels.ResumeLayout(False)
        Me.gbPiePalette.ResumeLayout(False)
        Me.gbColors.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
