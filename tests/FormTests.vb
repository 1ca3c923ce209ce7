''' <summary>
''' Drives the main window and its Settings, colour, legend, help and browse windows the way a user
''' would, then checks the settings globals, the written Settings.inf and the texts shown. Each
''' window test starts through StartMain, which writes a new Settings.inf in a new working folder
''' from CustomLegend and CustomPalette, so the sizes and colours expected below come from those
''' constants. Modal windows and message boxes are answered by a DialogAnswerer that must be alive
''' while the click that opens them runs, and most assertions read its Shown list. Tests share the
''' module globals, so some clear them before checking what GetSettings reloads.
''' </summary>
Public Class FormTests
    Private Const Sentinel As String = "F1F2F3F4F5F6"

    ''' <summary>A temporary key whose date was yesterday, made by the program's own encoder.</summary>
    Private Function ExpiredTempPW() As String
        Return CalcPWExpDate(Mid(BldDate(Date.Today.AddDays(-1)), 3, 6))
    End Function

    <Fact>
    Sub MainWindowIsCreatedWithItsResources()
        Using Frm As New Form1
            Assert.Equal("QUAVABEX Disk Space Detective", Frm.Text)
        End Using
    End Sub

    <Fact>
    Sub StartBeginsTheTrialAndReadsTheSavedSettings()
        Dim Boxes As List(Of String) = Nothing
        Dim Frm As Form1 = StartMain(Sentinel, Boxes)
        ' The single message box must carry the trial notice, and a regex group cuts out its day
        ' count.
        Dim Days As Integer = CInt(Text.RegularExpressions.Regex.Match(Boxes.Single(), "Your trial will expire in (\d+) days\.").Groups(1).Value)
        ' Any count from 30 through 32 passes, not one exact number.
        Assert.InRange(Days, 30, 32)
        Assert.True(PWValid)
        Assert.True(Frm.btnGo.Enabled)
        ' The new key must also be written back as a quoted "TempPW" line in Settings.inf.
        Assert.NotEqual(Sentinel, SetTempPW)
        Assert.Contains("""TempPW""=""" & SetTempPW & """", File.ReadAllText("Settings.inf"))
        ' WriteSettings stored the working folder as RootDir and 3 as MaxLargeFiles, and both come
        ' back into the text boxes.
        Assert.Equal(Environment.CurrentDirectory, Frm.txtRootDir.Text)
        Assert.Equal("3", Frm.txtMaxLargeFiles.Text)
        Assert.Equal({"Blue", "Orange", "Yellow", "Green", "White"}, ImgArr.Select(Function(l) l.ColorName))
        ' The first level in CustomLegend is 2 GB, so CalcSize gives 2 × 1024^3 bytes, and integer
        ' division by 1024^3 yields 2.
        Assert.Equal(2L, DetUtil.CalcSize(ImgArr(0)) \ (1024L ^ 3))
        ' Palette entry 0 comes from CustomPalette and is kept both as its name and as a brush
        ' colour.
        Assert.Equal("Navy", strPiePalette(0))
        Assert.Equal(Color.Navy.ToArgb(), PiePalette(0).Color.ToArgb())
        Frm.Close()
    End Sub

    <Fact>
    Sub StartWithAPassedTrialLocksEverythingButSettings()
        Dim Boxes As List(Of String) = Nothing
        Dim Frm As Form1 = StartMain(ExpiredTempPW(), Boxes)
        Assert.Equal("Your trial has expired. You must enter a valid Product Key to use this product.", Boxes.Single())
        Assert.False(PWValid)
        Assert.False(Frm.btnGo.Enabled)
        ' Loading and scanning are locked, but Settings stays enabled so that a key can be
        ' entered.
        Assert.False(Frm.mnuFileLoad.Enabled)
        Assert.True(Frm.mnuFileSettings.Enabled)
        Frm.Close()
    End Sub

    <Fact>
    Sub LicenceRulesRefuseMalformedKeysAndDates()
        Assert.Equal("The Key must be 25 characters long.", CheckProductKey("", ProductKeyCode))
        Assert.Equal("Key is not valid.", CheckProductKey(New String("A"c, 25), ProductKeyCode))
        ' These two 25-letter keys differ only in that the second leaves out O and ends in Z; they
        ' get different messages.
        Assert.Equal("Field must contain chars A-Z or 0-9.", CheckProductKey("ABCDEFGHIJKLMNOPQRSTUVWXY", ProductKeyCode))
        Assert.Equal("Key is not valid.", CheckProductKey("ABCDEFGHIJKLMNPQRSTUVWXYZ", ProductKeyCode))
        Dim OutDate As Date
        ' Each malformed temporary key is reported as expired and leaves OutDate at Date.MinValue.
        For Each Bad In {"F1F2F3", "F1F2F3F4F5FG", "000000000000"}
            Assert.Equal("The date has expired", ChkExpDate(Bad, OutDate))
            Assert.Equal(Date.MinValue, OutDate)
        Next
        Assert.Equal("The date has expired", ChkExpDate(ExpiredTempPW(), OutDate))
        Assert.Equal(Date.Today.AddDays(-1), OutDate)
        ' With no product key and an expired temporary key, CheckPW refuses.
        SetProductKey = "" : SetTempPW = ExpiredTempPW()
        Assert.False(CheckPW().PWOK)
    End Sub

    <Fact>
    Sub GetSettingsNeedsTheFileAndStopsAtALineWithoutEquals()
        NewWorkDir()
        ' NewWorkDir gives an empty folder, so there is no Settings.inf to open.
        Assert.StartsWith("Error opening file:", GetSettings())
        ' The lines are a valid RootDir, a blank line, a line without an equals sign, and a valid
        ' MaxLargeFiles.
        File.WriteAllLines("Settings.inf", {"""RootDir""=""/data""", "", "MaxLargeFiles", """MaxLargeFiles""=""7"""})
        SetMaxLargeFiles = 0
        ' The blank line passes, and reading stops at the third line with this message; RootDir,
        ' set before it, is kept.
        Assert.Equal("Line must be in the format Setting=value", GetSettings())
        Assert.Equal("/data", SetRootDir)
        Assert.Equal(0, SetMaxLargeFiles)
    End Sub

    <Fact>
    Sub SettingsWindowSavesAndStartsTheTrialOfALockedProgram()
        ' Starts locked with yesterday's key, so saving a new temporary key here must unlock the
        ' program.
        Dim Frm As Form1 = StartMain(ExpiredTempPW())
        Using Answer As New DialogAnswerer
            Answer.OnWindow = Sub(f)
                                  Dim Sets As FormSets = f
                                  ' The 12-digit temporary key is split over three boxes of four
                                  ' digits.
                                  Sets.Temp1.Text = "F1F2" : Sets.Temp2.Text = "F3F4" : Sets.Temp3.Text = "F5F6"
                                  ' Level 2, Orange in CustomLegend, gets a new colour; palette
                                  ' entry 2 then gets an ffRRGGBB value.
                                  Sets.optL2.Checked = True
                                  Sets.txtColor.Text = "Purple"
                                  Sets.btnChange.PerformClick()
                                  Sets.optP02.Checked = True
                                  Sets.txtColor.Text = "ff102030"
                                  Sets.btnChange.PerformClick()
                                  Sets.btnSave.PerformClick()
                                  Answer.Shown.Add(Sets.lblMsg.Text)
                              End Sub
            Frm.mnuFileSettings.PerformClick()
            Assert.Equal("", Answer.Shown.Single())
        End Using
        Assert.True(PWValid)
        Assert.True(Frm.btnGo.Enabled)
        Dim Saved As String = File.ReadAllText("Settings.inf")
        ' Settings.inf stores the legend with its inner quotes doubled, and Replace turns the
        ' expected level-2 fragment from Orange into Purple.
        Assert.Contains("""""Orange"""",""""100"""",""""MB"""",".Replace("Orange", "Purple"), Saved)
        Assert.Contains("""PiePalette""=""""""Navy"""",""""ff102030""""", Saved)
        ' Clears the globals so that the next checks see only what GetSettings reloads from the
        ' file.
        ImgArr = Nothing : PiePalette = Nothing : SetTempPW = Nothing
        Assert.Equal("", GetSettings())
        Assert.Equal("Purple", ImgArr(1).ColorName)
        Assert.Equal("ff102030", strPiePalette(1))
        ' An empty answer means the reloaded temporary key has not expired.
        Assert.Equal("", ChkExpDate(SetTempPW, Nothing))
        Frm.Close()
    End Sub

    <Fact>
    Sub SettingsWindowRefusesWhatItsRulesDoNotAllow()
        Dim Frm As Form1 = StartMain(Sentinel)
        ' Opened without a modal loop, so each PerformClick runs its handler directly and lblMsg
        ' can be read afterwards.
        Dim Sets As New FormSets
        Sets.Show()
        ' Puts the whole key into the first box and blanks the other boxes, then saves and returns
        ' the message.
        Dim Save = Function(Root As String, Max As String, Key As String, Temp As String) As String
                       Sets.txtRootDir.Text = Root : Sets.txtMaxLargeFiles.Text = Max
                       Sets.Perm1.Text = Key : Sets.Perm2.Text = "" : Sets.Perm3.Text = "" : Sets.Perm4.Text = "" : Sets.Perm5.Text = ""
                       Sets.Temp1.Text = Temp : Sets.Temp2.Text = "" : Sets.Temp3.Text = ""
                       Sets.btnSave.PerformClick()
                       Return Sets.lblMsg.Text
                   End Function
        Dim Dir As String = Environment.CurrentDirectory
        ' The later calls pass a valid folder and count, so only the key fields can fail.
        Assert.Equal("Value cannot be spaces.", Save(" ", "3", "", ""))
        Assert.Equal("Directory not found.", Save(Dir & "/none", "3", "", ""))
        Assert.Equal("Value must be digits 0-9.", Save(Dir, "3x", "", ""))
        ' A 5-character key and a 25-letter key get two texts that differ only in a comma after
        ' A-Z.
        Assert.Equal("Product Key must be 25 characters, A-Z or 0-9 (or blank)", Save(Dir, "3", "ABCDE", ""))
        Assert.Equal("Product Key must be 25 characters, A-Z, or 0-9 (or blank)", Save(Dir, "3", "ABCDEFGHIJKLMNOPQRSTUVWXY", ""))
        ' Eleven digits fail on length, and the next call fails on the non-hex G.
        Assert.Equal("Temporary Key must be 12 hex digits, 0-F", Save(Dir, "3", "", "F1F2F3F4F5F"))
        Assert.Equal("Temporary Key must be 12 hex digits, 0-F", Save(Dir, "3", "", "F1F2F3F4F5FG"))

        Dim Change = Function(Level As RadioButton, Num As String, Mult As RadioButton, Colour As String) As String
                         Level.Checked = True
                         Sets.txtNum.Text = Num : Mult.Checked = True : Sets.txtColor.Text = Colour
                         Sets.btnChange.PerformClick()
                         Return Sets.lblMsg.Text
                     End Function
        Assert.Equal("Value must be digits 0-9.", Change(Sets.optL2, "1x", Sets.optMB, "Red"))
        Assert.Equal("Value must be in the range 1-9999.", Change(Sets.optL2, "0", Sets.optMB, "Red"))
        Assert.Equal("Value must be in the range 1-9999.", Change(Sets.optL2, "10000", Sets.optMB, "Red"))
        ' Level 1 is 2 GB, so 2 GB for level 2 is not smaller; level 3 is 10 MB, so 10 MB is not
        ' greater.
        Assert.Equal("Value must be smaller than the next higher level's size.", Change(Sets.optL2, "2", Sets.optGB, "Red"))
        Assert.Equal("Value must be greater than the next lower level's size.", Change(Sets.optL2, "10", Sets.optMB, "Red"))
        Assert.Equal("Value must be a known color, or in the format ffRRGGBB.", Change(Sets.optL2, "500", Sets.optMB, "Rouge"))
        ' 500 MB lies between 10 MB and 2 GB, and Purple is a known colour, so the level is
        ' accepted and its label is updated.
        Assert.Equal("", Change(Sets.optL2, "500", Sets.optMB, "Purple"))
        Assert.Equal("> 500 MB", Sets.lblL02.Text)
        ' The lowest level takes 0 bytes, although level 2 refused 0.
        Assert.Equal("", Change(Sets.optL5, "0", Sets.optBytes, "Gray"))
        Sets.optP03.Checked = True
        ' Only six characters, not the eight of ffRRGGBB.
        Sets.txtColor.Text = "ff1020"
        Sets.btnChange.PerformClick()
        Assert.Equal("Value must be a known color, or in the format ffRRGGBB.", Sets.lblMsg.Text)
        Sets.Hide()
        Frm.Close()
    End Sub

    <Fact>
    Sub ColourPickerStartsOnBlackForTextThatIsNoColour()
        ' Started and closed only to load the settings globals that the Settings window reads.
        StartMain(Sentinel).Close()
        Dim Sets As New FormSets
        Sets.Show()
        Sets.txtColor.Text = "no colour"
        Using Answer As New DialogAnswerer
            ' The colour dialog is answered with OK and no choice, so it returns its starting
            ' colour.
            Sets.btnSelColor.PerformClick()
        End Using
        Assert.Equal("Black", Sets.txtColor.Text)
        Sets.Hide()
    End Sub

    <Fact>
    Sub KnownColoursWindowListsEveryKnownColour()
        StartMain(Sentinel).Close()
        Dim Names As New List(Of String)
        Using Answer As New DialogAnswerer
            Answer.OnWindow = Sub(f) Names.AddRange(CType(f, FormShowKnownColors).LV1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            ' Calls the private handler of the shared frmSets instance with a null sender and null
            ' arguments; the names must match KnownColorList in order.
            CallPrivate(frmSets, "btnShowKnown_Click", Nothing, Nothing)
        End Using
        Assert.Equal(DetUtil.KnownColorList.Select(Function(c) c.Name), Names)
        Assert.Contains("LawnGreen", Names)
    End Sub

    <Fact>
    Sub LegendWindowShowsTheCurrentLevelsEachTimeItOpens()
        Dim Frm As Form1 = StartMain(Sentinel)
        Dim Texts As New List(Of String)
        Using Answer As New DialogAnswerer
            Answer.OnWindow = Sub(f)
                                  Dim Leg As FormLegend = f
                                  Texts.AddRange({Leg.lblL01.Text, Leg.lblL02.Text, Leg.lblL03.Text, Leg.lblL04.Text, Leg.lblL05.Text})
                                  Assert.NotNull(Leg.pbErr.Image)
                              End Sub
            CallPrivate(Frm, "lnkLegend_LinkClicked", Nothing, Nothing)
            Assert.Equal({"> 2 GB", "> 100 MB", "> 10 MB", "> 1 MB", "> 0 bytes"}, Texts)
            ' Level 1 becomes 3 GB and the image list is rebuilt, and the next opening must show
            ' it.
            ImgArr(0).SizeNum = 3
            BldImageList()
            Texts.Clear()
            CallPrivate(Frm, "lnkLegend_LinkClicked", Nothing, Nothing)
            Assert.Equal("> 3 GB", Texts(0))
        End Using
        Frm.Close()
    End Sub

    <Fact>
    Sub HelpMenuShowsAboutAndPointsAtTheHelpFile()
        Dim Frm As Form1 = StartMain(Sentinel)
        Using Answer As New DialogAnswerer
            ' The default handler records About as its title and text box text joined by a line
            ' feed; Help adds nothing to Shown, as Single checks.
            Frm.mnuHelpAbout.PerformClick()
            Frm.mnuHelpHelp.PerformClick()
            Assert.StartsWith("About Disk Space Detective" & vbLf & "Disk Space Detective" & ChrW(174) & " - Version 2.5.0000", Answer.Shown.Single())
        End Using
        Assert.Equal("DiskDet.chm", Frm.HP1.HelpNamespace)
        Assert.Equal("Introduction.htm", Frm.HP1.GetHelpKeyword(Frm))
        Frm.Close()
    End Sub

    <Fact>
    Sub BrowseKeepsTheFolderTheDialogReturns()
        Dim Frm As Form1 = StartMain(Sentinel)
        Dim Dir As String = Directory.CreateDirectory("pick").FullName
        Frm.txtRootDir.Text = Dir
        Using Answer As New DialogAnswerer
            ' The folder dialog is answered with OK, so the folder kept is the one it opened on.
            Frm.btnBrzRootDir.PerformClick()
        End Using
        Assert.Equal(Dir, Frm.txtRootDir.Text)
        Frm.Close()
    End Sub
End Class
