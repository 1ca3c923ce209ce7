Imports System.IO
Imports DiskDetUtil

Public Class Form1

    ''' <summary>
    ''' Gate for pbChartPie_Paint: DrawGraph runs only while this is True, so the chart arrays can
    ''' be rebuilt safely while it is False.
    ''' </summary>
    Private DrawChart As Boolean
    ''' <summary>
    ''' Slice values for the pie, stored as Object so Array.Sort can order them. There are 10 slots
    ''' (indexes 0 to 9), and TV1_AfterSelect trims the array to the number actually used.
    ''' </summary>
    Private ChartDataC(9) As Object
    Private ChartDataLbl(9) As String
    ''' <summary>
    ''' Number of slots filled in ChartDataC/ChartDataLbl. It is also the next free index that
    ''' AddChartEnt writes to, and it never goes past 10.
    ''' </summary>
    Private NumChartEnt As Integer
    ''' <summary>
    ''' Denominator for slice angles in DrawGraph: the selected directory's SubTotSize, not the sum
    ''' of the charted slices.
    ''' </summary>
    Private ChartTotSize As Long
    ''' <summary>
    ''' Set when more than 10 candidate slices were offered. DrawGraph then labels the last palette
    ''' slice "Other", because that slice absorbs whatever the dropped entries left over.
    ''' </summary>
    Private ChartMaxPiecesExceeded As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Startup sequence. The order matters: the global handler and frmForm1 are set before anything
    ''' that may need them, settings must load before InitForm1 reads SetRootDir/SetMaxLargeFiles,
    ''' and the password check runs last so SetCtrlRestr can override the enabled state InitForm1
    ''' just set.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ErrMsg As String
        Dim PW As PWRec

        '-------------
        ' Set the Global Error handler
        '-------------
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf GlobalErrHandler

        '---------------
        'INITIALIZATION
        '---------------

        frmForm1 = Me  'Needed by many functions

        SetHelp() 'Setup the helpfile

        ' The logo is read from an embedded resource through LoadEmbImage rather than from a file
        ' beside the program.
        pbLogo.Image = LoadEmbImage("BDSlogo120.gif")

        'Retrieve the processor specific settings
        ErrMsg = GetSettings()
        ' A non-empty ErrMsg means GetSettings failed. End terminates the whole process, so no
        ' later step runs without settings.
        If ErrMsg <> "" Then
            MessageBox.Show("Unable to load settings. Product cannot continue. Additional information:" & _
               ErrMsg, "Settings Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If

        'Init the encryption key values
        ErrMsg = Mid("QUAVABEX Disk Space Detective" & Space(32), 1, 32)
        ' The phrase is padded with 32 spaces and cut by Mid to exactly 32 characters, so both
        ' byte arrays are 32 bytes long. The same bytes serve as DiskKey and DiskIV.
        DetUtil.DiskKey = System.Text.Encoding.ASCII.GetBytes(ErrMsg)
        DetUtil.DiskIV = System.Text.Encoding.ASCII.GetBytes(ErrMsg)

        'Set the panel positions
        TV1.Dock = DockStyle.Left
        ' Docking is laid out from the back of the z-order forward. The SendToBack calls below
        ' leave TV1 at the very back, so it claims the left edge first, Splitter1 sits next to it,
        ' and PanRight fills what remains.
        PanRight.Dock = DockStyle.Fill
        PanFields.Dock = DockStyle.Top
        ' The pie picture box is re-parented into PanRight so it fills the space under PanFields
        ' (docked Top) instead of the whole form.
        pbChartPie.Parent = PanRight
        pbChartPie.Dock = DockStyle.Fill
        PanRight.SendToBack()
        Splitter1.SendToBack()
        TV1.SendToBack()

        'Init the form vars, ctrls, etc
        InitForm1()

        'Check for the password
        PW = CheckPW()  'Contains routine to display pword entry window
        ' A valid password may still carry a warning flag, in which case NumDays is passed to the
        ' expiration message. An invalid one keeps the form usable only through the File menu and
        ' Settings (see SetCtrlRestr).
        If PW.PWOK Then
            PWValid = True
            If PW.SendWarn Then SendWarnPWRC(PW.NumDays) 'Show expriration warning
        Else
            PWValid = False
            SendBadPWRC()
            SetCtrlRestr()
        End If

        ' EMsg is set outside this form. When it is non-empty here, it is shown in the status bar
        ' with a beep once startup finishes.
        If EMsg <> "" Then
            Beep()
            SBP1.Text = EMsg
        End If

    End Sub

    ''' <summary>
    ''' Points the HelpProvider at the compiled help file that mnuHelpHelp_Click opens, and attaches
    ''' hover tips to the main controls.
    ''' </summary>
    Private Sub SetHelp()
        HP1.HelpNamespace = "DiskDet.chm"

        TT1.SetToolTip(TV1, "A tree view showing the subdirectory sizes in the root directory.")
        TT1.SetToolTip(lblRootDir, "The directory to be scanned.")
        TT1.SetToolTip(txtRootDir, "The directory to be scanned.")
        TT1.SetToolTip(btnBrzRootDir, "Display a dialog to help you select a root directory.")
        TT1.SetToolTip(btnGo, "Start a scan operation.")
        TT1.SetToolTip(btnCancel, "Cancel the current scan operation.")
        TT1.SetToolTip(btnLargeFiles, "Display a sorted list of the largest files found during the last scan.")
        TT1.SetToolTip(lbllblSkipFile, "The number of files that were unable to be processed during the last scan.")
        TT1.SetToolTip(lblSkipFile, "The number of files that were unable to be processed during the last scan.")
        TT1.SetToolTip(lbllblSkipDir, "The number of directories that were unable to be processed during the last scan.")
        TT1.SetToolTip(lblSkipDir, "The number of directories that were unable to be processed during the last scan.")
        TT1.SetToolTip(btnShowSkipped, "Display  the directories and files that were unable to be processed during the last scan.")
        TT1.SetToolTip(lblMaxLargeFiles, "Sets the maximum size of the Large Files list.")
        TT1.SetToolTip(txtMaxLargeFiles, "Sets the maximum size of the Large Files list.")
        TT1.SetToolTip(lnkLegend, "Display a legend showing the meaning of the icons in the tree view.")
        TT1.SetToolTip(pbChartPie, "The selected tree view entry's subdirectories and files shown in a pie chart.")
    End Sub

    ''' <summary>
    ''' Puts the form back into its no-data state. It is called at startup and again by
    ''' mnuFileLoad_Click when a session file fails to load, so anything a partial load filled in
    ''' (tree, large-file list, text boxes) is cleared or reset to the settings defaults.
    ''' </summary>
    Private Sub InitForm1()
        SetCtrlEnabled(True)
        btnLargeFiles.Enabled = False
        btnShowSkipped.Enabled = False
        mnuFileSave.Enabled = False
        pbChartPie.BackColor = Color.White
        DrawChart = False
        pbChartPie.Visible = False
        LargeFileArr = Nothing
        ' Starts the smallest-large-file tracker at the largest possible Long, the same reset
        ' btnGo_Click does before a scan.
        LFSmallest = Long.MaxValue
        ' BldImageList must run before ImgList is assigned to TV1, so the tree has its size icons
        ' before any node is added.
        BldImageList()  'Set the tree view icons
        TV1.Nodes.Clear()
        TV1.ImageList = ImgList
        TV1.ImageIndex = 0
        TV1.SelectedImageIndex = -1
        txtRootDir.Text = SetRootDir
        txtMaxLargeFiles.Text = CStr(SetMaxLargeFiles)
    End Sub

    ''' <summary>
    ''' Runs a scan. It validates the inputs, clears the previous results, lets BldTree fill TV1,
    ''' then re-enables controls according to what the scan produced. BldTree runs on this call, and
    ''' btnCancel_Click only sets CnlPend, which is checked once BldTree returns.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim StatusMsg As String

        '------------------
        'Set the edit form
        '------------------
        SBP1.Text = EditFields()
        ' EditFields returns "" when both inputs are valid. Any other text is the error, shown in
        ' the status bar, and the scan is not started.
        If SBP1.Text <> "" Then Beep() : Exit Sub

        '----------------
        'initialize stuff
        '----------------
        LFMaxEnt = CInt(txtMaxLargeFiles.Text)
        SetCtrlEnabled(False)
        DrawChart = False
        pbChartPie.Visible = False
        btnLargeFiles.Enabled = False
        LargeFileArr = Nothing
        LFSmallest = Long.MaxValue
        btnShowSkipped.Enabled = False

        '------------------------- 
        'Have at it....
        '-------------------------
        StatusMsg = BldTree(txtRootDir.Text, TV1)

        '-------------
        'Finishing up
        '-------------
        If CnlPend Then
            ' On cancel the large-file list is discarded, so btnLargeFiles stays disabled for a
            ' partial scan.
            SBP1.Text = "Action Cancelled"
            LargeFileArr = Nothing
        Else
            If StatusMsg <> "" Then SBP1.Text = StatusMsg Else SBP1.Text = "Complete"
        End If
        SetCtrlEnabled(True)
        If Not LargeFileArr Is Nothing Then btnLargeFiles.Enabled = True
        ' Val treats the label text as a number. For example, "0" and "3" sum to 3, which enables
        ' btnShowSkipped, and it stays disabled only when both counts are zero.
        If Val(lblSkipDir.Text) + Val(lblSkipFile.Text) > 0 Then btnShowSkipped.Enabled = True
        ' Selecting the top node raises TV1_AfterSelect, which draws the chart for the scanned
        ' root.
        TV1.SelectedNode = TV1.TopNode
    End Sub

    'Because we have no admin code, lock down all the data entry controls
    Private Sub SetCtrlRestr()
        btnGo.Enabled = False
        txtRootDir.Enabled = False
        btnBrzRootDir.Enabled = False
        btnCancel.Enabled = False
        lnkLegend.Enabled = False
        txtMaxLargeFiles.Enabled = False
        mnuFile.Enabled = True
        mnuFileLoad.Enabled = False
        mnuFileSave.Enabled = False
        mnuFileSettings.Enabled = True
        mnuHelp.Enabled = False
    End Sub

    ''' <summary>
    ''' Opens the folder browser at the directory currently typed, and copies the choice back only
    ''' when the user confirms with OK.
    ''' </summary>
    Private Sub btnBrzRootDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrzRootDir.Click
        With FBD1
            .Description = "Select a Root:"
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = txtRootDir.Text
        End With

        If FBD1.ShowDialog = DialogResult.OK Then txtRootDir.Text = FBD1.SelectedPath
    End Sub

    ''' <summary>
    ''' Validates txtRootDir and txtMaxLargeFiles, trimming both in place. It returns "" when both
    ''' are valid, otherwise the first error message, and puts focus on the offending box.
    ''' </summary>
    Private Function EditFields() As String
        Dim Chk As String
        Dim DI As IO.DirectoryInfo

        '-----------------------
        ' Edit the root directory
        '-----------------------
        txtRootDir.Text = Trim(txtRootDir.Text)
        If txtRootDir.Text = "" Then
            txtRootDir.Focus()
            Return "Value cannot be spaces."
        Else
            Try
                ' Building a DirectoryInfo does not touch the disk, but it rejects malformed
                ' paths. Existence is checked separately below.
                DI = New DirectoryInfo(txtRootDir.Text)  'will throw inn invalid char exception
            Catch ex As System.Exception
                txtRootDir.Focus()
                Return "Directory must be in a valid format."
            End Try
            If Not DI.Exists Then
                txtRootDir.Focus()
                Return "Directory not found."
            End If
        End If

        '---------------------------
        'Edit the MaxLargeFiles entry
        '---------------------------
        txtMaxLargeFiles.Text = Trim(txtMaxLargeFiles.Text)
        ' A non-empty result from CheckDigits is an error message, returned unchanged to the
        ' caller.
        Chk = DetUtil.CheckDigits(txtMaxLargeFiles.Text)
        If Chk <> "" Then
            txtMaxLargeFiles.Focus()
            Return Chk
        End If
        ' Zero passes this check. With 0 the scan runs with LFMaxEnt = 0.
        If Val(txtMaxLargeFiles.Text) < 0 Then
            txtMaxLargeFiles.Focus()
            Return "Value must be >= zero."
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Builds the pie chart data for the selected node: one slice per child directory with a
    ''' non-zero size, plus a "Files" slice for files directly in the directory. The data is sorted
    ''' and the chart repainted. Every early exit leaves the chart hidden.
    ''' </summary>
    Private Sub TV1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV1.AfterSelect
        Dim ChildNode As TreeNode
        Dim NI, ChildNI As NodeData
        Dim ChildColl As TreeNodeCollection
        Dim I As Integer

        '------------------------ 
        'Don't show a chart if the selected node is being built.
        ' Also, don't show a chart if no subdirs with a size > 0 are not found.
        '------------------------
        pbChartPie.Visible = False
        ' While a scan or load is adding nodes, selections are ignored because the NodeData tags
        ' may be incomplete.
        If BldActive Then Exit Sub
        SelNode = TV1.SelectedNode
        If SelNode.Tag Is Nothing Then Exit Sub
        NI = CType(SelNode.Tag, NodeData)
        ' A zero total would make every slice angle a division by zero in DrawGraph, so such nodes
        ' get no chart.
        If NI.SubTotSize = 0 Then Exit Sub

        SelNode.Expand()  'one must expand the node in order to get its childs
        ChildColl = SelNode.Nodes
        If ChildColl.Count = 0 Then Exit Sub

        ' Both arrays are recreated at 10 slots because a previous selection may have trimmed them
        ' shorter with ReDim Preserve.
        ReDim ChartDataC(9)
        ReDim ChartDataLbl(9)
        NumChartEnt = 0
        ChartTotSize = NI.SubTotSize  'The directory size displayed on the chart
        ChartMaxPiecesExceeded = False
        '----------------------------
        'Yes, we have data to chart...
        '----------------------------
        For I = 0 To ChildColl.Count - 1
            ChildNode = ChildColl.Item(I)
            ' Nodes without a NodeData tag, or with a zero size, produce no slice.
            If ChildNode.Tag Is Nothing Then Continue For
            ChildNI = CType(ChildNode.Tag, NodeData)
            If ChildNI.SubTotSize = 0 Then Continue For
            AddChartEnt(NumChartEnt, ChartDataLbl, ChartDataC, ChildNI.Name, ChildNI.SubTotSize)
        Next I

        '------------------
        'Check for files at this level
        '------------------
        If NI.SubFileSize > 0 Then  'Add it only if it is > 0
            ' Files directly in this directory compete for a slot like any subdirectory. With 10
            ' slots already full, this slice replaces the smallest one only if it is larger.
            AddChartEnt(NumChartEnt, ChartDataLbl, ChartDataC, "Files", NI.SubFileSize)
        End If
        ' Reached when every child and the files total zero. This also keeps the ReDim below from
        ' ever using a bound of -1.
        If NumChartEnt = 0 Then Exit Sub

        '---------------------
        'Resize the arrays so that they have same # of elements actually used.
        '---------------------
        If NumChartEnt < ChartDataC.Length Then
            ' Trims to the used count, for example 3 entries give indexes 0 to 2, so Array.Sort
            ' and DrawGraph's LBound/UBound loop see no empty slots.
            ReDim Preserve ChartDataC(NumChartEnt - 1)
            ReDim Preserve ChartDataLbl(NumChartEnt - 1)
        End If

        '----------------------
        'Sort the data
        '----------------------
        Array.Sort(ChartDataC, ChartDataLbl, 0, ChartDataC.Length, myReverserClass1)

        '---------------------
        'All set, draw it...
        '---------------------
        DrawChart = True
        ' Invalidate only queues a repaint, so the header text set on the next line is already in
        ' place when DrawGraph reads pbChartPie.Text.
        pbChartPie.Visible = True
        pbChartPie.Invalidate()
        pbChartPie.Text = NI.Name

        '------------------
        'Display the directory contents
        '------------------
        SBP1.Text = ""
        ' Adds this directory's own skipped-file and skipped-directory counts to the status bar.
        ' When both are present they are separated by three spaces.
        If NI.NumSkipFiles > 0 Then
            SBP1.Text &= NI.NumSkipFiles & "Files skipped"
        End If
        If NI.NumSkipDirs > 0 Then
            If SBP1.Text <> "" Then SBP1.Text &= "   "
            SBP1.Text &= NI.NumSkipDirs & " Sub Dirs skipped"
        End If
    End Sub

    ''' <summary>
    ''' Adds one slice to a fixed-capacity set. While there is room it appends at NextAvail and
    ''' advances it. When full, it scans for the smallest value and overwrites it only if inVal is
    ''' larger. Example with 10 slots whose smallest is 5 at index 3: 8 replaces index 3, while 4 is
    ''' dropped. Either way ChartMaxPiecesExceeded becomes True.
    ''' </summary>
    Private Sub AddChartEnt(ByRef NextAvail As Integer, ByRef LblA() As String, ByRef ValA() As Object, _
                            ByVal inLbl As String, ByVal inVal As Long)
        Dim LowestVal As Long
        Dim LowestSub As Long
        Dim I As Long

        'Add a chart entry
        If NextAvail < ValA.Length Then  'There is room
            ValA(NextAvail) = inVal
            LblA(NextAvail) = inLbl
            NextAvail += 1
        Else   'No room.  If this entry is > the smallest one alrdy there, replace it
            ChartMaxPiecesExceeded = True
            ' The search starts at the largest Long so the first slot always becomes the initial
            ' minimum. On ties the earliest index is kept, because the comparison is strict.
            LowestVal = Long.MaxValue
            LowestSub = 0
            For I = 0 To ValA.Length - 1
                If ValA(CInt(I)) < LowestVal Then
                    LowestVal = CLng(ValA(CInt(I)))
                    LowestSub = I
                End If
            Next I
            If inVal > ValA(CInt(LowestSub)) Then
                ValA(CInt(LowestSub)) = inVal
                LblA(CInt(LowestSub)) = inLbl
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only raises the flag. The running BldTree is expected to poll CnlPend and stop, after which
    ''' btnGo_Click reports "Action Cancelled".
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CnlPend = True
    End Sub

    Private Sub lnkLegend_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLegend.LinkClicked
        frmLegend.ShowDialog()
    End Sub

    ''' <summary>
    ''' Painting happens on every invalidate, including resizes, so drawing is skipped unless
    ''' TV1_AfterSelect has prepared data.
    ''' </summary>
    Private Sub pbChartPie_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbChartPie.Paint
        If DrawChart Then DrawGraph(e)
    End Sub

    'This draws the pie chart for the selected TV1 entry.
    Sub DrawGraph(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Font height of the header text. It sets the header band's height and the vertical offset
        ' of the pie and legend.
        Dim EntHt As Integer  'Used to size the text
        Dim PieHt As Integer  'Size of the pie chart
        Dim LegWidth As Integer  'Size of the prtion right of the pie chart (use for line labels)
        Dim BotPos As Integer  '(Bottom position) Starting position of the lower part of the pic
        Dim TotHt As Integer  'Total height of the graph
        Dim VideoH As Integer  'Video ctrl height
        Dim Pen0 As Pen
        '------------------
        'Other vars
        '------------------
        Dim I As Integer
        Dim XD As Integer
        Dim XH As Integer
        Dim PieAngle As Integer
        Dim LineDisp As Integer
        Dim HdrRect As RectangleF  'Header label
        Dim PieRect As RectangleF  'Where the pie goes
        Dim BoxRect As RectangleF  'Rectanges used in the DrawString function
        Dim LineRect As RectangleF
        Dim TextFont As Font
        Dim BoxColor As Pen
        Dim BoxRectI As Rectangle
        Dim PieRectI As Rectangle
        '-----------
        'Init stuff
        '-----------
        Pen0 = New Pen(Color.Black, 2)
        TextFont = New Font("Times New Roman", 12)
        Dim TFH As Font
        TFH = New Font("Times New Roman", 12)

        '-------------------
        'Verify that there is data to work with
        '-------------------
        If NumChartEnt < 1 Then GoTo DrawDone  'Exit if no data
        EntHt = TFH.Height
        ' Provisional legend width used only for the minimum-size test below. It is recomputed
        ' from the actual pie size afterwards.
        LegWidth = 189  'The label text to the right of the pic
        '--------------------------------------
        'Make sure the draw area is large enough to display something
        '   0 for error border + 3 for pic border + text + 3 for pack + 30 for pie + 3 for pad + 0 for error border
        '--------------------------------------
        BotPos = 3 + EntHt + 3
        TotHt = BotPos + 30 + 3
        If pbChartPie.Height < TotHt Or pbChartPie.Width < LegWidth Then GoTo DrawDone  'Not large enough to draw something

        '--------------------
        'Determine the pie size.  Make the pie and text the same height.  Note text is smaller so the pie
        ' bigger
        ' 3 for border + pie + 3 for border + 3 for padding + 150 (min text width) + 3 for padding
        '--------------------
        PieHt = pbChartPie.Height - 3 - EntHt - 3 - 3  'Pie and text are same height.
        If pbChartPie.Width - 3 - 3 - 150 - 3 < PieHt Then PieHt = pbChartPie.Width - 3 - 3 - 150 - 3 'shrink to width
        LegWidth = pbChartPie.Width - 3 - PieHt - 3 - 3  'Remaining width

        '----------------
        'Setup the rectangles used to display the data
        '----------------
        HdrRect = New RectangleF(3, 3, pbChartPie.Width - 3 - 3, EntHt)  'Header label
        ' The pie sits at the left under the header. Legend rows start at the same height,
        ' immediately to its right.
        PieRect = New RectangleF(3, 3 + EntHt + 3, PieHt, PieHt)  'Where the pie goes
        PieRectI = New Rectangle(CInt(PieRect.X), CInt(PieRect.Y), CInt(PieRect.Width), CInt(PieRect.Height))
        BoxRect = New RectangleF(3 + PieHt + 3, 3 + EntHt + 3, LegWidth, VideoH)  'First rectange

        '-----------------
        'Draw it
        '-----------------
        DrawBox(pbChartPie.Text, TFH, HdrRect, "C", e)

        XD = 0
        XH = 0
        ' XD is the running start angle in degrees and XH is the running legend row offset in
        ' pixels. Both only advance for slices actually drawn.
        For I = LBound(ChartDataC) To UBound(ChartDataC)
            If I = UBound(ChartDataC) Then
                ' The last slice takes whatever is left of the circle, so rounding or dropped
                ' entries never leave a gap. Example: total 1000 with slices 600, 250 and 150
                ' gives 216 and 90, and the last is 360-306 = 54.
                PieAngle = 360 - XD  'make sure you finish up
            Else
                ' Rounded to whole degrees with CInt, so 333 of 1000 bytes becomes 119.88, drawn
                ' as 120.
                PieAngle = CInt(ChartDataC(I) / ChartTotSize * 360)
            End If
            If PieAngle < 0 Then PieAngle = 0
            If PieAngle > 360 Then PieAngle = 360
            ' Keeps the accumulated angle from running past a full circle when earlier slices
            ' rounded up.
            If XD + PieAngle > 360 Then PieAngle = 360 - XD

            If PieAngle > 0 Then  'Draw the angles greater than zero
                ' GDI+ measures angles clockwise from 3 o'clock, so subtracting 90 starts the
                ' first slice at 12 o'clock. Each slice takes its brush from PiePalette at the
                ' same index.
                e.Graphics.FillPie(PiePalette(I), PieRectI, (XD - 90) Mod 360, PieAngle)
                Dim ChartLbl As String
                ' When entries were dropped by AddChartEnt, the slice at the palette's last index
                ' is labelled "Other" instead of its own name, because it closes the circle with
                ' the remainder.
                If I = UBound(PiePalette) And ChartMaxPiecesExceeded Then
                    ChartLbl = "Other"
                Else
                    ChartLbl = ChartDataLbl(I)
                End If

                ' A square colour swatch as high as one text line, followed by the label text in
                ' the same row. Rows are spaced one text height plus 2 px apart.
                BoxRectI = New Rectangle(CInt(BoxRect.X), CInt(BoxRect.Y + XH), TextFont.Height, TextFont.Height)  'This is the box with color
                LineDisp = BoxRectI.X + BoxRectI.Width  'First column is where the box with color & line text
                LineRect = New RectangleF(LineDisp, BoxRect.Y + XH, _
                                         LegWidth, TextFont.Height)
                BoxColor = New Pen(PiePalette(I))
                e.Graphics.DrawRectangle(BoxColor, BoxRectI)
                BoxColor.Dispose()
                e.Graphics.FillRectangle(PiePalette(I), BoxRectI)
                DrawBox(" - " & ChartLbl, TFH, LineRect, "", e)

                '------------------
                'Handle this for the next TV entry
                '------------------
                XD = XD + PieAngle
                XH = XH + (TextFont.Height + 2)  '2 for padding
            End If

            'We can stop now
            If XD > 360 Then Exit For
        Next I

DrawDone:
        ' All exits, including the early GoTo when there is no data or no room, pass through here
        ' so the pen and both fonts are disposed.
        Pen0.Dispose() : TextFont.Dispose() : TFH.Dispose()
    End Sub


    ''' <summary>
    ''' Draws str in black inside drawRect. The alignment code is compared after UCase, so "r"/"c"
    ''' work too, and anything else, including "", aligns to the left.
    ''' </summary>
    Sub DrawBox(ByVal str As String, ByVal Font As Font, ByVal drawRect As RectangleF, ByVal hAlign As String, _
            ByVal e As System.Windows.Forms.PaintEventArgs)

        'hAlign - Horizontal text alignment. can be "R" for right or "C" for center.

        Dim drawFormat As New StringFormat()

        Select Case UCase(hAlign)
            Case "R"
                drawFormat.Alignment = StringAlignment.Far
            Case "C"
                drawFormat.Alignment = StringAlignment.Center
            Case Else
                drawFormat.Alignment = StringAlignment.Near
        End Select
        e.Graphics.DrawString(str, Font, System.Drawing.Brushes.Black, drawRect, drawFormat)
    End Sub

    ''' <summary>
    ''' A resize changes the pie and legend geometry, so the chart is recomputed from scratch on the
    ''' next paint.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If DrawChart Then pbChartPie.Invalidate()
    End Sub

    Private Sub btnLargeFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLargeFiles.Click
        ' The root directory is handed to the large-file window before it opens.
        frmLargeFiles.txtRootDir.Text = txtRootDir.Text
        frmLargeFiles.ShowDialog()
    End Sub

    Private Sub btnShowSkipped_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowSkipped.Click
        frmSkipped.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the Introduction topic of the file set in SetHelp.
    ''' </summary>
    Private Sub mnuHelpHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpHelp.Click
        Help.ShowHelp(Me, HP1.HelpNamespace, HelpNavigator.Topic, "Introduction.htm")
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        DetUtil.ShowAbout(CStr(SetProductRel.DotDec))
    End Sub

    ''' <summary>
    ''' Restores a saved session. Each encrypted line read through DetUtil.ReadEncr is a
    ''' keyword=value pair, and keywords may arrive in any order. The "treeview" and "largefiles"
    ''' keywords hand the following lines to LoadTree and LoadLargeFiles, which read until an "E"
    ''' record. Any error jumps to Cleanup with a message and the form is reset.
    ''' </summary>
    Private Sub mnuFileLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileLoad.Click
        Dim DR As DialogResult
        Dim OpenDlg As New OpenFileDialog
        Dim FN As String
        Dim LineNum As Integer
        Dim DecBuff As String
        Dim Commands As String
        Dim TBuf As String
        Dim Keyword As String
        Dim Release As String
        Dim FldLen As Integer
        Dim Buff As String
        Dim Msg As String
        Dim K As Integer
        Dim srSes As StreamReader
        Dim Chk As String
        Dim OkOpn As Boolean

        With OpenDlg
            .CheckPathExists = True
            .DefaultExt = "inf"
            .Filter = "inf files (*.inf)|*.inf|All files (*.*)|*.*"
            .FilterIndex = 1
            .Multiselect = False
            .RestoreDirectory = True
            .ShowHelp = False
            .ShowReadOnly = False
            .Title = "Load Session Informaion"
        End With

        DR = OpenDlg.ShowDialog()

        If DR <> DialogResult.OK Then
            Beep()
            SBP1.Text = "Operation cancelled."
            Exit Sub
        End If

        '---------------------
        ' Check if file exists
        '---------------------
        FN = OpenDlg.FileName
        Try
            ' File.Exists does not throw for bad paths, but the Try still routes any failure here
            ' into the status bar instead of an unhandled error.
            If Not File.Exists(FN) Then
                Beep()
                SBP1.Text = "File " & FN & " not found."
                Exit Sub
            End If
        Catch Ex As System.Exception
            Beep()
            SBP1.Text = "File " & FN & " not able to be processed. Add'l info:" & Ex.Message
            Exit Sub
        End Try
        '----------------
        'Open the file
        '----------------
        Try
            srSes = New StreamReader(FN)
        Catch ex As System.Exception
            Beep()
            SBP1.Text = "Error opening " & FN & ". Add'l info:" & ex.Message
            Exit Sub
        End Try

        '-----------------------
        ' Ok, process the file...
        '-----------------------
        OkOpn = True
        ' Old results are cleared before parsing, so a partially read file never mixes with the
        ' previous scan.
        TV1.Nodes.Clear()
        txtRootDir.Text = ""
        frmSkipped.txtSkipped.Text = ""
        lblSkipDir.Text = CStr(0)
        lblSkipFile.Text = CStr(0)
        pbChartPie.Visible = False
        LargeFileArr = Nothing
        ImgArr = Nothing
        ' BldActive blocks TV1_AfterSelect while nodes are being added, and CnlPend is cleared so
        ' a stale cancel does not affect this load.
        BldActive = True
        CnlPend = False

        Do While srSes.Peek > -1
NextLine:
            '-------------------------------
            'Read the next line and parse it
            '-------------------------------
            Try
                Buff = DetUtil.ReadEncr(srSes)
            Catch ex As System.Exception
                Msg = ex.Message
                GoTo Cleanup
            End Try
            ' LineNum starts at 0 and counts every line read. LoadTree and LoadLargeFiles take it
            ' ByRef, so error messages keep counting through the nested sections.
            LineNum = LineNum + 1
            ' A blank line is skipped by jumping straight back to the read.
            If Buff = "" Then GoTo NextLine

            Commands = Buff
            ' As used here, ParseStr leaves the text before "=" in Keyword and the rest in
            ' Commands. The keyword is lower-cased so matching is case-insensitive.
            DetUtil.ParseStr(Commands, Keyword, "=")
            Keyword = LCase(Trim(Keyword))
            Try
                Commands = DetUtil.TrimQuotes(Commands)
            Catch ex As System.Exception
                Msg = "Line " & LineNum & ", Error processing keyword:" & ex.Message
                GoTo Cleanup
            End Try

            Select Case Keyword
                Case "release"
                    ' Saved by mnuFileSave_Click as the product release. It is stored here.
                    Release = Commands
                Case "rootdir"
                    txtRootDir.Text = Commands
                Case "legend"
                    TBuf = Commands
                    Try
                        ' The legend value is a field list: a count, then ColorName, SizeMult and
                        ' SizeNum for each entry, in the order mnuFileSave_Click writes them.
                        DetUtil.RtvFld(TBuf, DecBuff, FldLen, 4)
                    Catch ex As System.Exception
                        Msg = "Line " & LineNum & ", Error processing legend:" & ex.Message
                        GoTo Cleanup
                    End Try
                    Chk = DetUtil.CheckDigits(DecBuff)
                    If Chk <> "" Then
                        Msg = "Line " & LineNum & ", Error processing legend:" & Chk
                        GoTo Cleanup
                    End If
                    ' The count is checked as digits first. A count of 3 gives ImgArr(0 To 2), and
                    ' a count of 0 gives an empty array so the loop below does not run.
                    ReDim ImgArr(CInt(CDbl(DecBuff) - 1))
                    For K = LBound(ImgArr) To UBound(ImgArr)
                        Try
                            DetUtil.RtvFld(TBuf, ImgArr(K).ColorName, FldLen, 4)
                            DetUtil.RtvFld(TBuf, ImgArr(K).SizeMult, FldLen, 4)
                            DetUtil.RtvFld(TBuf, DecBuff, FldLen, 4)
                            ImgArr(K).SizeNum = CInt(DecBuff)
                        Catch ex As System.Exception
                            Msg = "Line " & LineNum & ", Error processing legend:" & ex.Message
                            GoTo Cleanup
                        End Try
                    Next K
                Case "treeview"
                    ' The "TreeView" line's own value is not used. The node records start on the
                    ' next line and end with an "E" record, after which this loop resumes with the
                    ' next keyword.
                    Msg = LoadTree(srSes, LineNum)
                    If Msg <> "" Then GoTo Cleanup
                Case "maxlargefiles"
                    Chk = DetUtil.CheckDigits(Commands)
                    If Chk <> "" Then
                        Msg = "Line " & LineNum & ", " & Chk
                        GoTo Cleanup
                    End If
                    ' The text is replaced only after the digits check, so the box never shows an
                    ' invalid value from the file.
                    txtMaxLargeFiles.Text = Commands
                Case "largefiles"
                    ' Same layout as the tree section: the following lines are large-file records
                    ' up to an "E" record.
                    Msg = LoadLargeFiles(srSes, LineNum)
                    If Msg <> "" Then GoTo Cleanup
                Case "skippedfiles"
                    Chk = DetUtil.CheckDigits(Commands)
                    If Chk <> "" Then
                        Msg = "Line " & LineNum & ", " & Chk
                        GoTo Cleanup
                    End If
                    lblSkipFile.Text = Commands
                Case "skippeddirs"
                    Chk = DetUtil.CheckDigits(Commands)
                    If Chk <> "" Then
                        Msg = "Line " & LineNum & ", " & Chk
                        GoTo Cleanup
                    End If
                    lblSkipDir.Text = Commands
                Case "skippedlog"
                    Try
                        ' The skipped log is written by DetUtil.StrToCell on save and decoded here
                        ' with the matching CellToStr.
                        frmSkipped.txtSkipped.Text = DetUtil.CellToStr(Commands)
                    Catch ex As System.Exception
                        Msg = "Line " & LineNum & ", Error retieving skipped file log:" & ex.Message
                        GoTo Cleanup
                    End Try
                Case Else
                    ' Unknown keywords stop the load rather than being ignored.
                    Msg = "Line " & LineNum & ", Invalid Keyword"
                    GoTo Cleanup
            End Select
        Loop

        '-------------
        'Reset the form to its starting point
        '-------------
        SetCtrlEnabled(True)
        ' Only sections actually present in the file enable their buttons, using the same tests as
        ' btnGo_Click.
        If Not LargeFileArr Is Nothing Then btnLargeFiles.Enabled = True
        If Val(lblSkipDir.Text) + Val(lblSkipFile.Text) > 0 Then btnShowSkipped.Enabled = True
        BldActive = False
        TV1.SelectedNode = TV1.TopNode
        ' Selecting the top node raises TV1_AfterSelect after BldActive has been cleared, so the
        ' root's chart is drawn. The top node is then expanded to show its children.
        TV1.SelectedNode.Expand()
        ' Clearing OkOpn marks success, so falling into Cleanup below keeps the loaded data.
        OkOpn = False

Cleanup:
        ' On error the form is reset through InitForm1, which also discards whatever the partial
        ' load added to TV1 and the text boxes.
        If OkOpn Then 'File had an error.  Clean it up
            InitForm1()
            SBP1.Text = "Error loading session values. Add'l info:" & Msg
        End If

        '------------------
        'Clean up
        '------------------
        If Not srSes Is Nothing Then
            Try
                srSes.Close()
            Catch ex As System.Exception
                'do nothing
            End Try
        End If
        ' Cleared on every path, including errors, so tree selections work again afterwards.
        BldActive = False

    End Sub

    ''' <summary>
    ''' Reads tree records until a record whose first field is "E" and rebuilds TV1 from them. Each
    ''' record carries the node's name, its parent's full path and its NodeData fields. Parents are
    ''' located with a stack of the current path, so records must arrive parent before child, the
    ''' order SaveNode writes. It returns "" on success, otherwise an error text.
    ''' </summary>
    Private Function LoadTree(ByRef srSes As StreamReader, ByRef LineNum As Integer) As String
        Dim DecBuff As String
        Dim NodeDir As String
        Dim NodeFN As String
        Dim FldLen As Integer
        Dim NodeStr As String
        Dim NodeBuf As String
        Dim TBuf As String
        Dim Buff As String
        Dim Commands As String
        Dim K As Integer
        Dim Chk As String
        Dim NdStk() As NodeStackRec

        Do While 1 = 1
            '-----------------
            'Err check
            '-----------------
            If srSes.Peek = -1 Then Return "End of file."
            '-------------------------------
            'Read the next line and parse it
            '-------------------------------
            Try
                Buff = DetUtil.ReadEncr(srSes)
            Catch ex As System.Exception
                Return "Line " & LineNum & ", Error processing tree view:" & ex.Message
            End Try
            LineNum = LineNum + 1
            TBuf = Buff
            Try
                DetUtil.RtvFld(TBuf, DecBuff, FldLen, 4)
            Catch ex As System.Exception
                Return "Line " & LineNum & ", Error processing tree view:" & ex.Message
            End Try
            ' The first field is the record type. Only "E" is acted on, and any other type is read
            ' as a node.
            If DecBuff = "E" Then Return ""  'We're done...

            Try
                DetUtil.RtvFld(TBuf, NodeDir, FldLen, 4)
                DetUtil.RtvFld(TBuf, NodeFN, FldLen, 4)
                DetUtil.RtvFld(TBuf, NodeStr, FldLen, 4)
            Catch ex As System.Exception
                Return "Line " & LineNum & ", Error processing tree view:" & ex.Message
            End Try

            ' The parent path may be empty only for the first record, which becomes the root.
            ' Every later record must name a parent.
            If NodeDir = "" Or (NodeFN = "" And Not NdStk Is Nothing) Or NodeStr = "" Then
                Return "Line " & LineNum & ", Values cannot be blank."
            End If

            '---------------------
            ' Get all the fields
            '--------------------
            Dim NI As New NodeData
            NodeBuf = NodeStr
            ' NodeStr is itself a field list of key="value" items built by BldNodeInfo. Each item
            ' is split at "=" and assigned by lower-cased key, and keys missing from the record
            ' keep their NodeData defaults.
            Do While NodeBuf <> ""
                Try
                    DetUtil.RtvFld(NodeBuf, DecBuff, FldLen, 4)
                Catch ex As System.Exception
                    Return "Line " & LineNum & ", Error retrieving Node data:" & ex.Message
                End Try
                Commands = DecBuff
                DetUtil.ParseStr(Commands, Buff, "=")
                Buff = LCase(Trim(Buff))
                Try
                    Commands = DetUtil.TrimQuotes(Commands)
                Catch ex As System.Exception
                    Return "Line " & LineNum & ", Error retrieving Node data:" & ex.Message
                End Try
                Select Case Buff
                    Case "name" : NI.Name = Commands
                    Case "numfiles"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.NumFiles = CLng(Val(Commands))
                    Case "numsubdirs"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.NumSubDirs = CLng(Val(Commands))
                    Case "subfilesize"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.SubFileSize = CLng(Val(Commands))
                    Case "subdirsize"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.SubDirSize = CLng(Val(Commands))
                    Case "subtotsize"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.SubTotSize = CLng(Val(Commands))
                    Case "numskipfiles"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.NumSkipFiles = CLng(Val(Commands))
                    Case "numskipdirs"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.NumSkipDirs = CLng(Val(Commands))
                    Case "subskipfiles"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.SubSkipFiles = CLng(Val(Commands))
                    Case "subskipdirs"
                        Chk = DetUtil.CheckDigits(Commands)
                        If Chk <> "" Then
                            Return "Line " & LineNum & ", Error retrieving Node data:" & Chk
                        End If
                        NI.SubSkipDirs = CLng(Val(Commands))
                    Case "sizeerr"
                        ' The flag is stored as a character by BoolToChar on save and converted
                        ' back here.
                        NI.SizeErr = DetUtil.CharToBool(Commands)
                    Case Else
                        Return "Line " & LineNum & ", Error retrieving Node data:" & "Invalid Keyword"
                End Select
            Loop

            '-----------------------
            'Ok, create the node
            '-----------------------
            Dim Node As New TreeNode
            ' The tree label is the name followed by the size text from CvtSizes, matching how
            ' nodes look after a scan.
            Node.Text = NI.Name & " " & DetUtil.CvtSizes(NI.SubTotSize)
            '------------------
            'Set the img based on the size 
            '------------------
            If NI.SizeErr Then
                Node.ImageIndex = ImgSizeErrOff
                Node.SelectedImageIndex = ImgSizeErrOff
            Else
                SetImageTV(Node, NI.SubTotSize)
            End If
            ' The NodeData tag is what TV1_AfterSelect, SaveNode and the chart read later. Nodes
            ' without it are skipped by the chart.
            Node.Tag = NI

            '--------------------------
            'Determine where to place the node
            '--------------------------
            If NdStk Is Nothing Then
                ReDim NdStk(0)  'Add to the stack
                NdStk(0).Node = Node
                NdStk(0).FullDir = NI.Name  'add to table
                TV1.Nodes.Add(Node)
            Else
                Dim FndNode As Integer = -1
                ' Searches from the deepest entry upward for the entry whose full path equals this
                ' record's parent path. The closest match to the current position is taken first.
                For K = UBound(NdStk) To LBound(NdStk) Step -1
                    If NdStk(K).FullDir = NodeFN Then
                        FndNode = K  'We found it
                        Exit For
                    End If
                Next K
                Select Case FndNode
                    ' No stack entry matches, so the stack is reset and the node is added as
                    ' another top-level node.
                    Case -1  'Not found.  We have a new root node
                        ReDim NdStk(0)  'Add to the stack
                        NdStk(0).Node = Node
                        NdStk(0).FullDir = NI.Name  'add to table
                        TV1.Nodes.Add(Node)  'Adding as a new root node
                    Case Else
                        'Parent found.  Add this node to the end of the parent level.
                        '  Entries deeper than the current FndNode get dropped
                        ReDim Preserve NdStk(FndNode + 1)
                        NdStk(FndNode).Node.Nodes.Add(Node)  'Add node to the end of the fnd entry
                        NdStk(FndNode + 1).Node = Node
                        NdStk(FndNode + 1).FullDir = BldDirName(NdStk(FndNode).FullDir, NI.Name)  'Add this record
                End Select
            End If
        Loop

    End Function

    ''' <summary>
    ''' Reads large-file records until a record whose first field is "E", appending each to
    ''' LargeFileArr as FileName, DirName and Size. It returns "" on success, otherwise an error
    ''' text.
    ''' </summary>
    Private Function LoadLargeFiles(ByRef srSes As StreamReader, ByRef LineNum As Integer) As String
        Dim DecBuff As String
        Dim FldLen As Integer
        Dim Buff As String
        Dim TBuf As String
        Dim Chk As String

        Do While 1 = 1
            '-----------------
            'Err check
            '-----------------
            If srSes.Peek = -1 Then Return "End of file."
            '-------------------------------
            'Read the next line and parse it
            '-------------------------------
            Try
                Buff = DetUtil.ReadEncr(srSes)
            Catch ex As System.Exception
                Return "Line " & LineNum & ", Error processing tree view:" & ex.Message
            End Try
            LineNum = LineNum + 1
            TBuf = Buff
            Try
                DetUtil.RtvFld(TBuf, DecBuff, FldLen, 4)
            Catch ex As System.Exception
                Return "Line " & LineNum & ", Error processing tree view:" & ex.Message
            End Try
            If DecBuff = "E" Then Return ""  'We're done...

            '---------------------
            'Reset the array size based on the # of entries
            '---------------------
            If LargeFileArr Is Nothing Then
                ' The array grows by one per record. ReDim Preserve to the old Length adds exactly
                ' one slot, for example Length 4 becomes indexes 0 to 4.
                ReDim LargeFileArr(0)
            Else
                ReDim Preserve LargeFileArr(LargeFileArr.Length)
            End If

            'Retrieve the data from the serialized string
            Try
                DetUtil.RtvFld(TBuf, LargeFileArr(UBound(LargeFileArr)).FileName, FldLen, 4)
                DetUtil.RtvFld(TBuf, LargeFileArr(UBound(LargeFileArr)).DirName, FldLen, 4)
                DetUtil.RtvFld(TBuf, DecBuff, FldLen, 4)
                Chk = DetUtil.CheckDigits(DecBuff)
                ' The size field must be digits. This check comes before CLng so non-numeric text
                ' is reported with its line number instead of raising.
                If Chk <> "" Then Return "Line " & LineNum & ":" & DecBuff
                LargeFileArr(UBound(LargeFileArr)).Size = CLng(DecBuff)
            Catch ex As System.Exception
                Return "Line " & LineNum & ", Error processing large files:" & ex.Message
            End Try
        Loop

    End Function

    ''' <summary>
    ''' Appends a line-numbered message to outMsg without any separator.
    ''' </summary>
    Private Sub AddWarn(ByRef outMsg As String, ByVal inLinNum As Integer, ByVal inMsg As String)
        outMsg &= "Line Number: " & inLinNum & ", " & inMsg
    End Sub

    ''' <summary>
    ''' Writes the current session as encrypted lines in this order: Release, RootDir, Legend, the
    ''' TreeView keyword followed by node records and an "E" record, MaxLargeFiles, the LargeFiles
    ''' keyword followed by "F" records and an "E" record, then the skipped counts and log. The
    ''' LoadTree and LoadLargeFiles sections depend on their records immediately following the
    ''' keyword line.
    ''' </summary>
    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        Dim RC As DialogResult
        Dim SaveDlg As New SaveFileDialog
        Dim FN As String
        Dim HdrStr As String
        Dim DetailStr As String
        Dim K As Integer
        Dim swSes As StreamWriter

        With SaveDlg
            .AddExtension = True
            .CheckFileExists = False
            .CheckPathExists = True
            .Filter = "inf files (*.inf)|*.inf|All files (*.*)|*.*"
            .FilterIndex = 1
            .DefaultExt = "inf"
            .OverwritePrompt = True
            .RestoreDirectory = True
            .ShowHelp = False
            .Title = "Save Session Informaion"
            .FileName = ""
        End With

        RC = SaveDlg.ShowDialog()
        If RC <> DialogResult.OK Then
            Beep()
            SBP1.Text = "Operation cancelled."
            Exit Sub
        End If

        FN = SaveDlg.FileName
        If File.Exists(FN) Then
            ' An existing file is removed first, with any failure ignored. The StreamWriter below
            ' is opened with append False, so it replaces the contents in any case.
            Try : File.Delete(FN) : Catch ex As System.Exception : End Try
        End If
        Try
            swSes = New StreamWriter(FN, False)
        Catch ex As System.Exception
            Beep()
            SBP1.Text = "Error opening " & FN & ". Add'l info:" & ex.Message
            Exit Sub
        End Try

        '-------------
        ' header rec
        '-------------
        Try
            DetUtil.WriteEncr(swSes, "Release=" & DetUtil.BldQuotes(CStr(SetProductRel.DotDec), True))
            DetUtil.WriteEncr(swSes, "RootDir=" & DetUtil.BldQuotes(txtRootDir.Text, True))
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            GoTo Cleanup
        End Try

        '--------------
        'Legend records
        '--------------
        HdrStr = ""
        ' The legend is written as its entry count followed by three fields per entry, exactly the
        ' sequence the "legend" case of mnuFileLoad_Click reads back.
        DetUtil.AddFld(HdrStr, CStr(ImgArr.Length), 4)
        For K = LBound(ImgArr) To UBound(ImgArr)
            DetUtil.AddFld(HdrStr, ImgArr(K).ColorName, 4)
            DetUtil.AddFld(HdrStr, ImgArr(K).SizeMult, 4)
            DetUtil.AddFld(HdrStr, CStr(ImgArr(K).SizeNum), 4)
        Next K
        Try
            DetUtil.WriteEncr(swSes, "Legend=" & DetUtil.BldQuotes(HdrStr, True))
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            GoTo Cleanup
        End Try

        '-------------------
        'Now for TreeView records
        '-------------------
        Try
            ' The "E" value here is only a placeholder. The loader ignores it and reads the node
            ' records from the following lines.
            DetUtil.WriteEncr(swSes, "TreeView=" & DetUtil.BldQuotes("E", True))
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            GoTo Cleanup
        End Try

        '-------------------
        'Save the TV recs
        '-------------------
        Try
            ' DetailStr is empty here, so the root is written with an empty parent path, the one
            ' case LoadTree accepts as a root.
            SaveNode(TV1.Nodes.Item(0), Nothing, swSes, DetailStr)
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            GoTo Cleanup
        End Try

        'Save the final "E" entry at the end of table
        HdrStr = ""
        ' The terminating record whose first field is "E" is what ends LoadTree's loop.
        DetUtil.AddFld(HdrStr, "E", 4)
        Try
            DetUtil.WriteEncr(swSes, HdrStr)
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            GoTo Cleanup
        End Try

        '-----------------------------------------
        'Save the MaxLargeFiles and LargeFiles
        '-----------------------------------------
        Try
            ' LFMaxEnt is the limit used by the last scan. Any later edit to the text box has
            ' already disabled this menu item.
            DetUtil.WriteEncr(swSes, "MaxLargeFiles=" & DetUtil.BldQuotes(CStr(LFMaxEnt), True))
            DetUtil.WriteEncr(swSes, "LargeFiles=" & DetUtil.BldQuotes("E", True))
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            GoTo Cleanup
        End Try
        If Not LargeFileArr Is Nothing Then
            For K = LBound(LargeFileArr) To UBound(LargeFileArr)
                HdrStr = ""
                ' Each large-file record starts with type "F". LoadLargeFiles only tests for "E",
                ' so any other first field is read as a file entry.
                DetUtil.AddFld(HdrStr, "F", 4)
                DetUtil.AddFld(HdrStr, LargeFileArr(K).FileName, 4)
                DetUtil.AddFld(HdrStr, LargeFileArr(K).DirName, 4)
                DetUtil.AddFld(HdrStr, CStr(LargeFileArr(K).Size), 4)
                Try
                    DetUtil.WriteEncr(swSes, HdrStr)
                Catch ex As System.Exception
                    Beep()
                    SBP1.Text = ex.Message
                    GoTo Cleanup
                End Try
            Next K
        End If
        HdrStr = ""
        DetUtil.AddFld(HdrStr, "E", 4)
        Try
            DetUtil.WriteEncr(swSes, HdrStr)
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            GoTo Cleanup
        End Try

        '-----------------------
        'skipped field
        '-----------------------
        Try
            DetUtil.WriteEncr(swSes, "SkippedFiles=" & DetUtil.BldQuotes(lblSkipFile.Text, True))
            DetUtil.WriteEncr(swSes, "SkippedDirs=" & DetUtil.BldQuotes(lblSkipDir.Text, True))
            ' The skipped log is encoded with StrToCell rather than BldQuotes, so the "skippedlog"
            ' case decodes it with CellToStr.
            DetUtil.WriteEncr(swSes, "SkippedLog=" & DetUtil.StrToCell(frmSkipped.txtSkipped.Text))
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            GoTo Cleanup
        End Try

Cleanup:
        '-----------------------
        'cleanup
        '-----------------------
        If Not swSes Is Nothing Then
            Try
                swSes.Close()
            Catch ex As System.Exception
                'do nothing
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Writes one "T" record for inNode, then recurses into its children. Parents therefore always
    ''' precede their descendants, which LoadTree's path stack needs. inPrefix is the parent's full
    ''' path, and each level extends it with BldDirName before descending.
    ''' </summary>
    Private Sub SaveNode(ByVal inNode As TreeNode, ByVal inParent As TreeNode, ByRef swSes As StreamWriter, _
                ByVal inPrefix As String)
        Dim NI As NodeData
        Dim CoNode As TreeNode
        Dim RsNode As String

        '-----------------------------------
        'Format is "type,name,parent-name,data"
        'data= "Name=xx, NumFiles=xx, NumSubDirs=xx, SubFileSize=xx, SubDirSize=xx, SubTotSize=xx, NumSkipFiles=xx,NumSkipDirs=xx,SubSkipFiles=xx,SubSkipDirs=xx, SizeErr-xx"
        '-----------------------------------
        NI = CType(inNode.Tag, NodeData)
        RsNode = ""
        DetUtil.AddFld(RsNode, "T", 4)
        DetUtil.AddFld(RsNode, NI.Name, 4)
        DetUtil.AddFld(RsNode, inPrefix, 4)
        DetUtil.AddFld(RsNode, BldNodeInfo(NI), 4)
        Try
            DetUtil.WriteEncr(swSes, RsNode)
        Catch ex As System.Exception
            Beep()
            SBP1.Text = ex.Message
            Exit Sub
        End Try

        'Do the children
        If inNode.LastNode Is Nothing Then Exit Sub 'No children
        ' Example: a root named "C:\" is written with prefix "", and its children are written with
        ' prefix "C:\". A grandchild under "Windows" gets "C:\Windows".
        inPrefix = BldDirName(inPrefix, NI.Name)   'Add the new name to the prefix
        For Each CoNode In inNode.Nodes
            Try
                SaveNode(CoNode, inNode, swSes, inPrefix)
            Catch ex As System.Exception
                Beep()
                SBP1.Text = ex.Message
                Exit Sub
            End Try
        Next CoNode

    End Sub

    ''' <summary>
    ''' Joins a parent path and a name with exactly one backslash. "C:\" with "Temp" gives
    ''' "C:\Temp", "C:\Data" with "Logs" gives "C:\Data\Logs", and an empty parent returns the name
    ''' unchanged. Both SaveNode and LoadTree build paths this way, so their paths match.
    ''' </summary>
    Private Function BldDirName(ByVal ParentDir As String, ByVal DirName As String) As String
        Dim ND As String

        If ParentDir = "" Then Return DirName
        ND = ParentDir
        If Mid(ND, ND.Length, 1) <> "\" Then ND &= "\"
        ND &= DirName
        Return ND
    End Function

    ''' <summary>
    ''' Serialises every NodeData field as a quoted key=value field. The key names must stay in step
    ''' with the Select Case in LoadTree, which matches them after lower-casing.
    ''' </summary>
    Private Function BldNodeInfo(ByVal inNodedata As NodeData) As String
        Dim Node As String

        DetUtil.AddFld(Node, "Name=" & DetUtil.BldQuotes(inNodedata.Name, True), 4)
        DetUtil.AddFld(Node, "NumFiles=" & DetUtil.BldQuotes(CStr(inNodedata.NumFiles), True), 4)
        DetUtil.AddFld(Node, "NumSubDirs=" & DetUtil.BldQuotes(CStr(inNodedata.NumSubDirs), True), 4)
        DetUtil.AddFld(Node, "SubFileSize=" & DetUtil.BldQuotes(CStr(inNodedata.SubFileSize), True), 4)
        DetUtil.AddFld(Node, "SubDirSize=" & DetUtil.BldQuotes(CStr(inNodedata.SubDirSize), True), 4)
        DetUtil.AddFld(Node, "SubTotSize=" & DetUtil.BldQuotes(CStr(inNodedata.SubTotSize), True), 4)
        DetUtil.AddFld(Node, "NumSkipFiles=" & DetUtil.BldQuotes(CStr(inNodedata.NumSkipFiles), True), 4)
        DetUtil.AddFld(Node, "NumSkipDirs=" & DetUtil.BldQuotes(CStr(inNodedata.NumSkipDirs), True), 4)
        DetUtil.AddFld(Node, "SubSkipFiles=" & DetUtil.BldQuotes(CStr(inNodedata.SubSkipFiles), True), 4)
        DetUtil.AddFld(Node, "SubSkipDirs=" & DetUtil.BldQuotes(CStr(inNodedata.SubSkipDirs), True), 4)
        DetUtil.AddFld(Node, "SizeErr=" & DetUtil.BldQuotes(DetUtil.BoolToChar(inNodedata.SizeErr), True), 4)
        Return Node
    End Function

    Private Sub txtRootDir_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRootDir.TextChanged
        ' Editing either input disables File > Save, so a session is not saved with a root
        ' directory or limit different from those the tree reflects.
        mnuFileSave.Enabled = False
    End Sub

    Private Sub txtMaxLargeFiles_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLargeFiles.TextChanged
        mnuFileSave.Enabled = False
    End Sub

    ''' <summary>
    ''' Closing during a scan or load sets the cancel flag so the running loop can stop.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Indicate that things should stop
        If BldActive Then CnlPend = True
    End Sub

    Private Sub mnuFileSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSettings.Click
        frmSets.ShowDialog()
    End Sub

    ''' <summary>
    ''' One level of the path stack used by LoadTree: the tree node at that depth and the full
    ''' directory path that child records name as their parent.
    ''' </summary>
    Public Structure NodeStackRec
        Dim Node As TreeNode
        Dim FullDir As String
    End Structure

End Class
