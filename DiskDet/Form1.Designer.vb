Partial Class Form1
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

    Friend WithEvents TV1 As System.Windows.Forms.TreeView
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents lblSkipDir As System.Windows.Forms.Label
    Friend WithEvents btnBrzRootDir As System.Windows.Forms.Button
    Friend WithEvents FBD1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtRootDir As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSkipFile As System.Windows.Forms.Label
    Friend WithEvents SBP1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StBar2 As System.Windows.Forms.StatusBar
    Friend WithEvents HP1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PanRight As System.Windows.Forms.Panel
    Friend WithEvents PanFields As System.Windows.Forms.Panel
    Friend WithEvents lnkLegend As System.Windows.Forms.LinkLabel
    Friend WithEvents pbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btnLargeFiles As System.Windows.Forms.Button
    Friend WithEvents txtMaxLargeFiles As System.Windows.Forms.TextBox
    Friend WithEvents btnShowSkipped As System.Windows.Forms.Button
    Friend WithEvents gbSkipped As System.Windows.Forms.GroupBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileLoad As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents TT1 As System.Windows.Forms.ToolTip
    Friend WithEvents lbllblSkipDir As System.Windows.Forms.Label
    Friend WithEvents lblRootDir As System.Windows.Forms.Label
    Friend WithEvents lbllblSkipFile As System.Windows.Forms.Label
    Friend WithEvents lblMaxLargeFiles As System.Windows.Forms.Label
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents pbChartPie As System.Windows.Forms.PictureBox
    Friend WithEvents mnuFileSettings As System.Windows.Forms.MenuItem
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.TV1 = New System.Windows.Forms.TreeView()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.lbllblSkipDir = New System.Windows.Forms.Label()
        Me.lblSkipDir = New System.Windows.Forms.Label()
        Me.lblRootDir = New System.Windows.Forms.Label()
        Me.txtRootDir = New System.Windows.Forms.TextBox()
        Me.btnBrzRootDir = New System.Windows.Forms.Button()
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lnkLegend = New System.Windows.Forms.LinkLabel()
        Me.lblSkipFile = New System.Windows.Forms.Label()
        Me.lbllblSkipFile = New System.Windows.Forms.Label()
        Me.StBar2 = New System.Windows.Forms.StatusBar()
        Me.SBP1 = New System.Windows.Forms.StatusBarPanel()
        Me.PanFields = New System.Windows.Forms.Panel()
        Me.gbSkipped = New System.Windows.Forms.GroupBox()
        Me.btnShowSkipped = New System.Windows.Forms.Button()
        Me.lblMaxLargeFiles = New System.Windows.Forms.Label()
        Me.txtMaxLargeFiles = New System.Windows.Forms.TextBox()
        Me.btnLargeFiles = New System.Windows.Forms.Button()
        Me.pbLogo = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.HP1 = New System.Windows.Forms.HelpProvider()
        Me.pbChartPie = New System.Windows.Forms.PictureBox()
        Me.PanRight = New System.Windows.Forms.Panel()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuFileLoad = New System.Windows.Forms.MenuItem()
        Me.mnuFileSave = New System.Windows.Forms.MenuItem()
        Me.mnuFileSettings = New System.Windows.Forms.MenuItem()
        Me.mnuHelp = New System.Windows.Forms.MenuItem()
        Me.mnuHelpHelp = New System.Windows.Forms.MenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem()
        Me.TT1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.SBP1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanFields.SuspendLayout()
        Me.gbSkipped.SuspendLayout()
        Me.PanRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'TV1
        '
        Me.TV1.Dock = System.Windows.Forms.DockStyle.Left
        Me.HP1.SetHelpKeyword(Me.TV1, "RefMain.htm#Treeview")
        Me.HP1.SetHelpNavigator(Me.TV1, System.Windows.Forms.HelpNavigator.Topic)
        Me.TV1.ImageIndex = -1
        Me.TV1.Location = New System.Drawing.Point(0, 0)
        Me.TV1.Name = "TV1"
        Me.TV1.SelectedImageIndex = -1
        Me.HP1.SetShowHelp(Me.TV1, True)
        Me.TV1.Size = New System.Drawing.Size(392, 577)
        Me.TV1.TabIndex = 0
        '
        'btnGo
        '
        Me.HP1.SetHelpKeyword(Me.btnGo, "RefMain.htm#Go")
        Me.HP1.SetHelpNavigator(Me.btnGo, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnGo.Location = New System.Drawing.Point(16, 40)
        Me.btnGo.Name = "btnGo"
        Me.HP1.SetShowHelp(Me.btnGo, True)
        Me.btnGo.TabIndex = 4
        Me.btnGo.Text = "Go"
        '
        'lbllblSkipDir
        '
        Me.lbllblSkipDir.Location = New System.Drawing.Point(8, 40)
        Me.lbllblSkipDir.Name = "lbllblSkipDir"
        Me.lbllblSkipDir.Size = New System.Drawing.Size(112, 16)
        Me.lbllblSkipDir.TabIndex = 5
        Me.lbllblSkipDir.Text = "Directories Skipped:"
        Me.lbllblSkipDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSkipDir
        '
        Me.lblSkipDir.Location = New System.Drawing.Point(120, 40)
        Me.lblSkipDir.Name = "lblSkipDir"
        Me.lblSkipDir.Size = New System.Drawing.Size(64, 16)
        Me.lblSkipDir.TabIndex = 6
        Me.lblSkipDir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRootDir
        '
        Me.lblRootDir.Location = New System.Drawing.Point(8, 8)
        Me.lblRootDir.Name = "lblRootDir"
        Me.lblRootDir.Size = New System.Drawing.Size(56, 24)
        Me.lblRootDir.TabIndex = 7
        Me.lblRootDir.Text = "Root Dir:"
        Me.lblRootDir.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRootDir
        '
        Me.HP1.SetHelpKeyword(Me.txtRootDir, "RefMain.htm#RootDir")
        Me.HP1.SetHelpNavigator(Me.txtRootDir, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtRootDir.Location = New System.Drawing.Point(72, 8)
        Me.txtRootDir.MaxLength = 256
        Me.txtRootDir.Name = "txtRootDir"
        Me.HP1.SetShowHelp(Me.txtRootDir, True)
        Me.txtRootDir.Size = New System.Drawing.Size(368, 20)
        Me.txtRootDir.TabIndex = 0
        Me.txtRootDir.Text = ""
        '
        'btnBrzRootDir
        '
        Me.HP1.SetHelpKeyword(Me.btnBrzRootDir, "RefMain.htm#BrzRootDir")
        Me.HP1.SetHelpNavigator(Me.btnBrzRootDir, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnBrzRootDir.Location = New System.Drawing.Point(448, 8)
        Me.btnBrzRootDir.Name = "btnBrzRootDir"
        Me.HP1.SetShowHelp(Me.btnBrzRootDir, True)
        Me.btnBrzRootDir.TabIndex = 2
        Me.btnBrzRootDir.Text = "Browse"
        '
        'btnCancel
        '
        Me.HP1.SetHelpKeyword(Me.btnCancel, "RefMain.htm#Cancel")
        Me.HP1.SetHelpNavigator(Me.btnCancel, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnCancel.Location = New System.Drawing.Point(16, 72)
        Me.btnCancel.Name = "btnCancel"
        Me.HP1.SetShowHelp(Me.btnCancel, True)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        '
        'lnkLegend
        '
        Me.HP1.SetHelpKeyword(Me.lnkLegend, "RefMain.htm#Legend")
        Me.HP1.SetHelpNavigator(Me.lnkLegend, System.Windows.Forms.HelpNavigator.Topic)
        Me.lnkLegend.Location = New System.Drawing.Point(24, 136)
        Me.lnkLegend.Name = "lnkLegend"
        Me.HP1.SetShowHelp(Me.lnkLegend, True)
        Me.lnkLegend.Size = New System.Drawing.Size(48, 16)
        Me.lnkLegend.TabIndex = 13
        Me.lnkLegend.TabStop = True
        Me.lnkLegend.Text = "Legend"
        '
        'lblSkipFile
        '
        Me.lblSkipFile.Location = New System.Drawing.Point(120, 16)
        Me.lblSkipFile.Name = "lblSkipFile"
        Me.lblSkipFile.Size = New System.Drawing.Size(64, 16)
        Me.lblSkipFile.TabIndex = 15
        Me.lblSkipFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbllblSkipFile
        '
        Me.lbllblSkipFile.Location = New System.Drawing.Point(32, 16)
        Me.lbllblSkipFile.Name = "lbllblSkipFile"
        Me.lbllblSkipFile.Size = New System.Drawing.Size(80, 16)
        Me.lbllblSkipFile.TabIndex = 14
        Me.lbllblSkipFile.Text = "Files Skipped:"
        Me.lbllblSkipFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StBar2
        '
        Me.StBar2.Location = New System.Drawing.Point(0, 555)
        Me.StBar2.Name = "StBar2"
        Me.StBar2.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBP1})
        Me.StBar2.ShowPanels = True
        Me.StBar2.Size = New System.Drawing.Size(552, 22)
        Me.StBar2.TabIndex = 16
        '
        'SBP1
        '
        Me.SBP1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.SBP1.MinWidth = 1000
        Me.SBP1.Width = 1000
        '
        'PanFields
        '
        Me.PanFields.Controls.Add(Me.gbSkipped)
        Me.PanFields.Controls.Add(Me.lblMaxLargeFiles)
        Me.PanFields.Controls.Add(Me.txtMaxLargeFiles)
        Me.PanFields.Controls.Add(Me.btnLargeFiles)
        Me.PanFields.Controls.Add(Me.pbLogo)
        Me.PanFields.Controls.Add(Me.Label3)
        Me.PanFields.Controls.Add(Me.lnkLegend)
        Me.PanFields.Controls.Add(Me.lblRootDir)
        Me.PanFields.Controls.Add(Me.txtRootDir)
        Me.PanFields.Controls.Add(Me.btnGo)
        Me.PanFields.Controls.Add(Me.btnCancel)
        Me.PanFields.Controls.Add(Me.btnBrzRootDir)
        Me.PanFields.Location = New System.Drawing.Point(8, 8)
        Me.PanFields.Name = "PanFields"
        Me.PanFields.Size = New System.Drawing.Size(528, 160)
        Me.PanFields.TabIndex = 0
        '
        'gbSkipped
        '
        Me.gbSkipped.Controls.Add(Me.lblSkipFile)
        Me.gbSkipped.Controls.Add(Me.btnShowSkipped)
        Me.gbSkipped.Controls.Add(Me.lbllblSkipDir)
        Me.gbSkipped.Controls.Add(Me.lblSkipDir)
        Me.gbSkipped.Controls.Add(Me.lbllblSkipFile)
        Me.HP1.SetHelpKeyword(Me.gbSkipped, "RefMain.htm#SkipFile")
        Me.HP1.SetHelpNavigator(Me.gbSkipped, System.Windows.Forms.HelpNavigator.Topic)
        Me.gbSkipped.Location = New System.Drawing.Point(104, 40)
        Me.gbSkipped.Name = "gbSkipped"
        Me.HP1.SetShowHelp(Me.gbSkipped, True)
        Me.gbSkipped.Size = New System.Drawing.Size(288, 64)
        Me.gbSkipped.TabIndex = 23
        Me.gbSkipped.TabStop = False
        '
        'btnShowSkipped
        '
        Me.btnShowSkipped.Location = New System.Drawing.Point(200, 24)
        Me.btnShowSkipped.Name = "btnShowSkipped"
        Me.btnShowSkipped.TabIndex = 23
        Me.btnShowSkipped.Text = "Show"
        '
        'lblMaxLargeFiles
        '
        Me.lblMaxLargeFiles.Location = New System.Drawing.Point(104, 112)
        Me.lblMaxLargeFiles.Name = "lblMaxLargeFiles"
        Me.lblMaxLargeFiles.Size = New System.Drawing.Size(88, 24)
        Me.lblMaxLargeFiles.TabIndex = 21
        Me.lblMaxLargeFiles.Text = "Max Large Files:"
        Me.lblMaxLargeFiles.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMaxLargeFiles
        '
        Me.HP1.SetHelpKeyword(Me.txtMaxLargeFiles, "RefMain.htm#MaxLargeFiles")
        Me.HP1.SetHelpNavigator(Me.txtMaxLargeFiles, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtMaxLargeFiles.Location = New System.Drawing.Point(200, 112)
        Me.txtMaxLargeFiles.MaxLength = 15
        Me.txtMaxLargeFiles.Name = "txtMaxLargeFiles"
        Me.HP1.SetShowHelp(Me.txtMaxLargeFiles, True)
        Me.txtMaxLargeFiles.Size = New System.Drawing.Size(80, 20)
        Me.txtMaxLargeFiles.TabIndex = 1
        Me.txtMaxLargeFiles.Text = ""
        '
        'btnLargeFiles
        '
        Me.HP1.SetHelpKeyword(Me.btnLargeFiles, "RefMain.htm#LargeFiles")
        Me.HP1.SetHelpNavigator(Me.btnLargeFiles, System.Windows.Forms.HelpNavigator.Topic)
        Me.btnLargeFiles.Location = New System.Drawing.Point(16, 104)
        Me.btnLargeFiles.Name = "btnLargeFiles"
        Me.HP1.SetShowHelp(Me.btnLargeFiles, True)
        Me.btnLargeFiles.TabIndex = 20
        Me.btnLargeFiles.Text = "Large Files"
        '
        'pbLogo
        '
        Me.pbLogo.Location = New System.Drawing.Point(400, 48)
        Me.pbLogo.Name = "pbLogo"
        Me.pbLogo.Size = New System.Drawing.Size(120, 96)
        Me.pbLogo.TabIndex = 19
        Me.pbLogo.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(296, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Press F1 for Help"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbChartPie
        '
        Me.HP1.SetHelpKeyword(Me.pbChartPie, "RefMain.htm#ChartPie")
        Me.HP1.SetHelpNavigator(Me.pbChartPie, System.Windows.Forms.HelpNavigator.Topic)
        Me.pbChartPie.Location = New System.Drawing.Point(128, 304)
        Me.pbChartPie.Name = "pbChartPie"
        Me.HP1.SetShowHelp(Me.pbChartPie, True)
        Me.pbChartPie.TabIndex = 18
        Me.pbChartPie.TabStop = False
        '
        'PanRight
        '
        Me.PanRight.Controls.Add(Me.pbChartPie)
        Me.PanRight.Controls.Add(Me.PanFields)
        Me.PanRight.Controls.Add(Me.StBar2)
        Me.PanRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanRight.Location = New System.Drawing.Point(392, 0)
        Me.PanRight.Name = "PanRight"
        Me.PanRight.Size = New System.Drawing.Size(552, 577)
        Me.PanRight.TabIndex = 20
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(392, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 577)
        Me.Splitter1.TabIndex = 21
        Me.Splitter1.TabStop = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileLoad, Me.mnuFileSave, Me.mnuFileSettings})
        Me.mnuFile.Text = "File"
        '
        'mnuFileLoad
        '
        Me.mnuFileLoad.Index = 0
        Me.mnuFileLoad.Text = "Load Session"
        '
        'mnuFileSave
        '
        Me.mnuFileSave.Index = 1
        Me.mnuFileSave.Text = "Save Session"
        '
        'mnuFileSettings
        '
        Me.mnuFileSettings.Index = 2
        Me.mnuFileSettings.Text = "Settings"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 1
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpHelp, Me.mnuHelpAbout})
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpHelp
        '
        Me.mnuHelpHelp.Index = 0
        Me.mnuHelpHelp.Text = "&Disk Space Detective Help"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 1
        Me.mnuHelpAbout.Text = "&About Disk Space Detective"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(944, 577)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PanRight)
        Me.Controls.Add(Me.TV1)
        Me.HelpButton = True
        Me.HP1.SetHelpKeyword(Me, "Introduction.htm")
        Me.HP1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.HP1.SetShowHelp(Me, True)
        Me.Text = "QUAVABEX Disk Space Detective"
        CType(Me.SBP1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanFields.ResumeLayout(False)
        Me.gbSkipped.ResumeLayout(False)
        Me.PanRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
