Imports System.Runtime.InteropServices

''' <summary>
''' Builds small folder trees under the working folder and scans them with the Go button, then
''' checks the tree, the large-file list, the skipped list, the pie chart and saved sessions.
''' </summary>
Public Class ScanTests
    ''' <summary>
    ''' Called directly so that the folder name can be given as raw bytes; the .NET path methods
    ''' take only strings.
    ''' </summary>
    <DllImport("libc")>
    Private Shared Function mkdir(ByVal PathBytes As Byte(), ByVal Mode As Integer) As Integer
    End Function

    ''' <summary>Writes a file of the given size (sparse, so large ones cost nothing).</summary>
    Private Shared Sub MakeFile(ByVal FilePath As String, ByVal Size As Long)
        ' Creates any missing parent folders first, so nested paths such as a/a1.bin need only one
        ' call.
        Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
        Using Fs As FileStream = File.Create(FilePath)
            Fs.SetLength(Size)
        End Using
    End Sub

    ''' <summary>
    ''' A folder whose name is not valid UTF-8: it is listed, but Mono can neither list nor open it,
    ''' so the scan meets a real read error.
    ''' </summary>
    Private Shared Sub MakeUnreadableDir(ByVal Parent As String)
        ' The name is parent/bad followed by byte 255, which is not valid UTF-8, and a zero byte
        ' that ends the path for the C call; mkdir returns 0 on success.
        Assert.Equal(0, mkdir(Text.Encoding.UTF8.GetBytes(Parent & "/bad").Concat({CByte(255), CByte(0)}).ToArray(), &H1ED))
    End Sub

    ''' <summary>Starts the program with a trial, then scans Root with the Go button.</summary>
    Private Shared Function Scan(ByVal Build As Action(Of String)) As Form1
        ' A well-formed trial key, so Go is enabled.
        Dim Frm As Form1 = StartMain("F1F2F3F4F5F6")
        Dim Root As String = Path.Combine(Environment.CurrentDirectory, "scan")
        Directory.CreateDirectory(Root)
        Build(Root)
        Frm.txtRootDir.Text = Root
        ' Results are read right after this click, so the scan has finished when PerformClick
        ' returns.
        Frm.btnGo.PerformClick()
        Return Frm
    End Function

    <Fact>
    Sub ScanSizesFoldersSortsThemAndKeepsTheLargestFiles()
        Dim Frm As Form1 = Scan(Sub(Root)
                                    MakeFile(Root & "/f.txt", 10)
                                    MakeFile(Root & "/a/a1.bin", 3000)
                                    MakeFile(Root & "/a/a2.bin", 1000)
                                    MakeFile(Root & "/b/c/big.bin", 1500000)
                                End Sub)
        Dim Top As TreeNode = Frm.TV1.Nodes.Cast(Of TreeNode).Single()
        ' The tree holds 10 + 3000 + 1000 + 1500000 = 1504010 bytes; divided by 1024 twice that is
        ' about 1.434, shown as 1.43 MB.
        Assert.Equal("scan 1.43 MB", Top.Text)
        ' Subfolders are ordered largest first: b has 1500000 bytes, and a has 4000 bytes, and
        ' 4000 / 1024 gives 3.9 KB.
        Assert.Equal({"b 1.43 MB", "a 3.9 KB"}, Top.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        ' With CustomLegend's levels 2 GB, 100 MB, 10 MB, 1 MB and 0 bytes at indexes 0 to 4, 1.43
        ' MB falls in the 1 MB level (3) and 3.9 KB falls in the 0-bytes level (4).
        Assert.Equal({3, 3, 4}, {Top.ImageIndex, Top.Nodes(0).ImageIndex, Top.Nodes(1).ImageIndex})
        Dim Info As NodeData = Top.Tag
        ' One file sits directly in scan, beside two subfolders; that file has 10 bytes, and the
        ' subfolders hold 3000 + 1000 + 1500000 = 1504000.
        Assert.Equal({1L, 2L, 10L, 1504000L}, {Info.NumFiles, Info.NumSubDirs, Info.SubFileSize, Info.SubDirSize})
        ' MaxLargeFiles is 3, so the 10-byte f.txt is left out.
        Assert.Equal({1500000L, 3000L, 1000L}, LargeFileArr.Select(Function(f) f.Size).OrderByDescending(Function(s) s))
        Assert.True(Frm.btnLargeFiles.Enabled)
        Assert.Equal("0", Frm.lblSkipDir.Text)
        Assert.False(Frm.btnShowSkipped.Enabled)
        ' Called with an empty root, BldTree returns a non-empty message, and BldActive is clear
        ' afterwards.
        Assert.NotEqual("", BldTree("", Frm.TV1))
        Assert.False(BldActive)
        Frm.Close()
    End Sub

    <Fact>
    Sub AFolderThatCannotBeReadGetsTheQuestionMarkAndIsListedAsSkipped()
        Dim Frm As Form1 = Scan(Sub(Root)
                                    MakeFile(Root & "/good/g.bin", 100)
                                    MakeUnreadableDir(Root)
                                End Sub)
        ' Found by its prefix, because the name carries the non-UTF-8 byte after "bad".
        Dim Bad As TreeNode = Frm.TV1.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text.StartsWith("bad"))
        Assert.Equal(ImgSizeErrOff, Bad.ImageIndex)
        Assert.True(CType(Bad.Tag, NodeData).SizeErr)
        ' The top node still gets a size image: 100 bytes falls in the 0-bytes level at index 4.
        Assert.Equal(4, Frm.TV1.Nodes(0).ImageIndex)
        ' The one unreadable folder gives a count of 2, which matches the two error lines, for
        ' subfolders and for files, that the skipped window lists.
        Assert.Equal("2", Frm.lblSkipDir.Text)
        Assert.True(Frm.btnShowSkipped.Enabled)
        Using Answer As New DialogAnswerer
            Frm.btnShowSkipped.PerformClick()
            ' The default handler joins the window title and its text box text with a line feed,
            ' and within the text the entries are separated by vbNewLine.
            Assert.StartsWith("Skipped Directories and Files" & vbLf & "Error retrieving subdirectories, " & Environment.CurrentDirectory & "/scan/bad", Answer.Shown.Single())
            Assert.Contains(vbNewLine & "Error retrieving files, " & Environment.CurrentDirectory & "/scan/bad", Answer.Shown.Single())
        End Using
        Frm.Close()
    End Sub

    <Fact>
    Sub LargeFileListReplacesItsSmallestWhenFull()
        Dim Dir As String = NewWorkDir()
        ' Sets the module globals that AddLargeFile uses: three slots and a new smallest value.
        LargeFileArr = Nothing : LFSmallest = Long.MaxValue : LFMaxEnt = 3
        ' Trace: 10, 30 and 20 fill the slots with 10 as the smallest; 15 replaces 10 and becomes
        ' the smallest; the second 15 and then 5 leave the set at 15, 20 and 30.
        For Each Size In {10, 30, 20, 15, 15, 5}
            MakeFile(Dir & "/f" & Size, Size)
            AddLargeFile(New FileInfo(Dir & "/f" & Size))
        Next
        Assert.Equal({15L, 20L, 30L}, LargeFileArr.Select(Function(f) f.Size).OrderBy(Function(s) s))
        Assert.Equal(15L, LFSmallest)
        ' With no slots, AddLargeFile never creates the list.
        LFMaxEnt = 0 : LargeFileArr = Nothing
        AddLargeFile(New FileInfo(Dir & "/f30"))
        Assert.Null(LargeFileArr)
    End Sub

    <Fact>
    Sub LargeFilesWindowOpensLargestFirstAndSortsByTheClickedColumn()
        Dim Frm As Form1 = Scan(Sub(Root)
                                    MakeFile(Root & "/b.bin", 9)
                                    MakeFile(Root & "/a.bin", 1000)
                                    MakeFile(Root & "/c.bin", 20)
                                End Sub)
        Dim Orders As New List(Of String)
        Using Answer As New DialogAnswerer
            Answer.OnWindow = Sub(f)
                                  ' Reads the shared frmLargeFiles instance and records each row
                                  ' as its name and the size from the third column.
                                  Dim LV As ListView = frmLargeFiles.LV1
                                  Dim Order = Sub() Orders.Add(String.Join(" ", LV.Items.Cast(Of ListViewItem).Select(Function(i) Trim(i.Text) & "=" & i.SubItems(2).Text)))
                                  Order()
                                  ' Clicks column 0 twice, then column 2, giving name ascending,
                                  ' name descending and size ascending after the largest-first
                                  ' opening order.
                                  For Each Col In {0, 0, 2}
                                      CallPrivate(frmLargeFiles, "LV1_ColumnClick", LV, New ColumnClickEventArgs(Col))
                                      Order()
                                  Next
                              End Sub
            Frm.btnLargeFiles.PerformClick()
        End Using
        Assert.Equal({"a.bin=1,000 c.bin=20 b.bin=9", "a.bin=1,000 b.bin=9 c.bin=20", "c.bin=20 b.bin=9 a.bin=1,000", "b.bin=9 c.bin=20 a.bin=1,000"}, Orders)
        Frm.Close()
    End Sub

    <Fact>
    Sub PieChartShowsTheTenLargestPiecesOfTheSelectedFolder()
        Dim Frm As Form1 = Scan(Sub(Root)
                                    ' d01 to d11 hold K × 1000 bytes, d12 holds 7000 + 5000 =
                                    ' 12000, and the root holds one 500-byte file.
                                    For K As Integer = 1 To 11
                                        MakeFile(Root & "/d" & K.ToString("00") & "/x", K * 1000)
                                    Next
                                    MakeFile(Root & "/d12/inner/x", 7000)
                                    MakeFile(Root & "/d12/y", 5000)
                                    MakeFile(Root & "/top", 500)
                                End Sub)
        Assert.True(Frm.pbChartPie.Visible)
        ' Ten pieces, from d12 (12000) down to d03 (3000); d02, d01 and the root's own files are
        ' left out, which sets the exceeded flag.
        Assert.Equal({"d12", "d11", "d10", "d09", "d08", "d07", "d06", "d05", "d04", "d03"}, GetPrivate(Frm, "ChartDataLbl"))
        Assert.True(GetPrivate(Frm, "ChartMaxPiecesExceeded"))
        ' Nodes(0) is d12, the largest, and its pieces are the subfolder inner (7000) and its own
        ' files (5000), labelled Files.
        Frm.TV1.SelectedNode = Frm.TV1.Nodes(0).Nodes(0)
        Assert.Equal({"inner", "Files"}, GetPrivate(Frm, "ChartDataLbl"))
        Assert.False(GetPrivate(Frm, "ChartMaxPiecesExceeded"))
        ' Renders the chart into a bitmap so that its drawing code runs for the two-piece chart.
        Frm.pbChartPie.DrawToBitmap(New Bitmap(600, 400), New Rectangle(0, 0, 600, 400))
        ' Nodes(1) is d11, which holds one file and no subfolders, and for it the chart is hidden.
        Frm.TV1.SelectedNode = Frm.TV1.Nodes(0).Nodes(1)
        Assert.False(Frm.pbChartPie.Visible)
        Frm.Close()
    End Sub

    <Fact>
    Sub SavedSessionLoadsBackAsItWas()
        Dim Frm As Form1 = Scan(Sub(Root)
                                    MakeFile(Root & "/a/b/f1", 5000)
                                    MakeFile(Root & "/a/f2", 700)
                                    MakeFile(Root & "/c/f3", 90)
                                    MakeUnreadableDir(Root & "/c")
                                End Sub)
        Dim Snapshot = Function() String.Join("|", {Frm.txtRootDir.Text, Frm.txtMaxLargeFiles.Text, Frm.lblSkipDir.Text, Frm.lblSkipFile.Text, _
                                                    frmSkipped.txtSkipped.Text, _
                                                    String.Join(",", ImgArr.Select(Function(l) l.ColorName & l.SizeNum & l.SizeMult)), _
                                                    String.Join(",", LargeFileArr.Select(Function(f) f.DirName & "/" & f.FileName & f.Size)), _
                                                    String.Join(",", AllNodes(Frm.TV1.Nodes).Select(Function(n) n.FullPath & n.ImageIndex & CType(n.Tag, NodeData).SubSkipDirs))}) _
                                                    .Replace(ChrW(&HFFFD), "?")
        Dim Before As String = Snapshot()
        Dim SessionFile As String = Path.Combine(Environment.CurrentDirectory, "session.inf")
        ' Both the Save and Open file dialogs are answered with SessionFile.
        Using Answer As New DialogAnswerer With {.FileName = SessionFile}
            Frm.mnuFileSave.PerformClick()
            Assert.DoesNotContain("RootDir", File.ReadAllText(SessionFile))
            ' Clears what the load must restore, so an equal snapshot shows the state came back
            ' from the file.
            Frm.TV1.Nodes.Clear() : LargeFileArr = Nothing : frmSkipped.txtSkipped.Text = "" : Frm.lblSkipDir.Text = "0"
            Frm.mnuFileLoad.PerformClick()
            Assert.Equal("", Frm.SBP1.Text)
            Assert.Equal(Before, Snapshot())

            ' A file that is not a session fails while Base64 is decoded, and the tree stays
            ' empty.
            File.WriteAllText(SessionFile, "not a session" & vbLf)
            Frm.mnuFileLoad.PerformClick()
            Assert.StartsWith("Error loading session values. Add'l info:Error converting from Base64:", Frm.SBP1.Text)
            Assert.Equal(0, Frm.TV1.Nodes.Count)
        End Using
        Frm.Close()
    End Sub

    Private Shared Function AllNodes(ByVal Nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Depth-first, so each node comes before its descendants.
        Return Nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function
End Class
