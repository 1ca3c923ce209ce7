' Edits the program's settings in a dialog: the root directory, the large-file limit, a product
' key split across five 5-character boxes, a temporary key split across three 4-character boxes,
' five size legend levels and ten pie palette colours. Load copies the shared settings into
' private working copies (tImgArr, tImgList, tPieArr), so the main form is untouched until Save. A
' level or pie option button sets CurrLvl and CurrType, and SetChgFields fills the edit boxes.
' Change validates the entry and commits it to the working copies, while Save validates every
' field and then SaveChanges writes the globals and the settings file. Which of Change and Save is
' enabled records unsaved state, and Closing reads it to decide whether to prompt.
Imports System.ComponentModel

Public Class FormSets
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Working copy of the legend images, one per level and indexed like tImgArr, so that colour
    ''' changes can be previewed without touching the shared ImgList.
    ''' </summary>
    Private tImgList As ImageList
    Private tPieList As ImageList
    Private CurrImg As Image
    ''' <summary>
    ''' Working legend levels, indices 0 to 4. EditSize requires sizes to fall strictly as the index
    ''' rises, so index 0 is the largest level.
    ''' </summary>
    Private tImgArr(4) As DiskDetUtil.LegImgRec
    ''' <summary>
    ''' Working pie colours as text. Load sizes it to match PiePalette, and it must reach index 9
    ''' because ten pie swatches read it.
    ''' </summary>
    Private tPieArr() As String
    ''' <summary>
    ''' Index of the level or pie slice being edited, read together with CurrType ("L" for legend,
    ''' "P" for pie).
    ''' </summary>
    Private CurrLvl As Integer
    Private CurrType As String

    Private Sub FormSets_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetHelp()
        ' Fixing both limits to the current size stops the dialog from being resized.
        frmSets.MaximumSize = frmSets.Size
        frmSets.MinimumSize = frmSets.Size

        txtRootDir.Text = SetRootDir
        txtMaxLargeFiles.Text = SetMaxLargeFiles

        Perm1.Text = ""
        Perm2.Text = ""
        Perm3.Text = ""
        Perm4.Text = ""
        Perm5.Text = ""
        ' The key is split five characters per box. A 25-character key fills all five boxes. A
        ' 12-character key fills Perm1 with characters 1-5, Perm2 with 6-10 and Perm3 with 11-12,
        ' and leaves Perm4 and Perm5 empty.
        If Len(SetProductKey) > 0 Then Perm1.Text = Mid(SetProductKey, 1, 5)
        If Len(SetProductKey) > 5 Then Perm2.Text = Mid(SetProductKey, 6, 5)
        If Len(SetProductKey) > 10 Then Perm3.Text = Mid(SetProductKey, 11, 5)
        If Len(SetProductKey) > 15 Then Perm4.Text = Mid(SetProductKey, 16, 5)
        If Len(SetProductKey) > 20 Then Perm5.Text = Mid(SetProductKey, 21, 5)

        Temp1.Text = ""
        Temp2.Text = ""
        Temp3.Text = ""
        ' The temporary key is split the same way, four characters per box, for up to 12
        ' characters.
        If Len(SetTempPW) > 0 Then Temp1.Text = Mid(SetTempPW, 1, 4)
        If Len(SetTempPW) > 4 Then Temp2.Text = Mid(SetTempPW, 5, 4)
        If Len(SetTempPW) > 8 Then Temp3.Text = Mid(SetTempPW, 9, 4)

        ' The key boxes are locked only when a full 25-character key is stored and the temporary
        ' key still equals DftTempPW. Otherwise they stay editable, and btnProductEnableSet
        ' unlocks them on demand.
        If Len(SetProductKey) = 25 And SetTempPW = DftTempPW Then
            SetPKEnabled(False)
        Else
            SetPKEnabled(True)
        End If

        Dim ct As Integer
        tImgList = New ImageList
        ReDim tImgArr(4)
        ' The loop bounds come from ImgArr, so ImgArr must not go past index 4 or tImgArr(ct)
        ' overflows.
        For ct = LBound(ImgArr) To UBound(ImgArr)
            tImgList.Images.Add(ImgList.Images(ct))
            tImgArr(ct) = ImgArr(ct)
        Next
        Call SetLvlImage(lblL01, pbL01, tImgList, tImgArr, 0)
        Call SetLvlImage(lblL02, pbL02, tImgList, tImgArr, 1)
        Call SetLvlImage(lblL03, pbL03, tImgList, tImgArr, 2)
        Call SetLvlImage(lblL04, pbL04, tImgList, tImgArr, 3)
        Call SetLvlImage(lblL05, pbL05, tImgList, tImgArr, 4)

        ReDim tPieArr(UBound(PiePalette))
        For ct = LBound(tPieArr) To UBound(tPieArr)
            tPieArr(ct) = strPiePalette(ct)
        Next
        Call SetPieImage(pbP01, tPieArr(0))
        Call SetPieImage(pbP02, tPieArr(1))
        Call SetPieImage(pbP03, tPieArr(2))
        Call SetPieImage(pbP04, tPieArr(3))
        Call SetPieImage(pbP05, tPieArr(4))
        Call SetPieImage(pbP06, tPieArr(5))
        Call SetPieImage(pbP07, tPieArr(6))
        Call SetPieImage(pbP08, tPieArr(7))
        Call SetPieImage(pbP09, tPieArr(8))
        Call SetPieImage(pbP10, tPieArr(9))

        ' Checking these buttons fires their CheckedChanged handlers, and the explicit assignments
        ' that follow set the starting state to legend level 0 no matter which handler ran last.
        optP01.Checked = True
        optL1.Checked = True
        CurrLvl = 0
        CurrType = "L"
        SetChgFields()
        ' Setting the text boxes above fired their TextChanged handlers, which enabled Save and
        ' Change, so both are reset here to show nothing is pending yet.
        btnSave.Enabled = False
        btnChange.Enabled = False
    End Sub

    Private Sub SetHelp()

        HP1.HelpNamespace = "DiskDet.chm"

        TT1.SetToolTip(gbLevels, "Select a level you wish to change.")
        TT1.SetToolTip(lblSize, "Enter an integer between 1 and 9999.")
        TT1.SetToolTip(txtNum, "Enter an integer between 1 and 9999.")
        TT1.SetToolTip(gbMult, "Select a multiplier.")
        TT1.SetToolTip(lblColor, "Select a known color or format ffrrggbb.")
        TT1.SetToolTip(txtColor, "Select a known color or format ffrrggbb.")
        TT1.SetToolTip(btnSelColor, "Show a Windows Color Dialog palette to help select a color.")
        TT1.SetToolTip(btnChange, "Register the changes made to the level.")
        TT1.SetToolTip(btnSave, "Save the changes and exit.")

    End Sub

    ''' <summary>
    ''' The unlock button is enabled exactly when the key boxes are locked, and disabled when they
    ''' are editable.
    ''' </summary>
    Private Sub SetPKEnabled(ByVal inSet As Boolean)
        Perm1.Enabled = inSet
        Perm2.Enabled = inSet
        Perm3.Enabled = inSet
        Perm4.Enabled = inSet
        Perm5.Enabled = inSet
        Temp1.Enabled = inSet
        Temp2.Enabled = inSet
        Temp3.Enabled = inSet
        btnProductEnableSet.Enabled = Not inSet
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when this button is cleared, and the handler does not test
    ''' Checked. The same applies to every level and pie handler below.
    ''' </summary>
    Private Sub optL1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optL1.CheckedChanged
        CurrLvl = 0
        CurrType = "L"
        SetChgFields()
    End Sub

    Private Sub optL2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optL2.CheckedChanged
        CurrLvl = 1
        CurrType = "L"
        SetChgFields()
    End Sub

    Private Sub optL3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optL3.CheckedChanged
        CurrLvl = 2
        CurrType = "L"
        SetChgFields()
    End Sub

    Private Sub optL4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optL4.CheckedChanged
        CurrLvl = 3
        CurrType = "L"
        SetChgFields()
    End Sub

    Private Sub optL5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optL5.CheckedChanged
        CurrLvl = 4
        CurrType = "L"
        SetChgFields()
    End Sub

    Private Sub optP01_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP01.CheckedChanged
        CurrLvl = 0
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP02_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP02.CheckedChanged
        CurrLvl = 1
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP03_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP03.CheckedChanged
        CurrLvl = 2
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP04_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP04.CheckedChanged
        CurrLvl = 3
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP05_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP05.CheckedChanged
        CurrLvl = 4
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP06_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP06.CheckedChanged
        CurrLvl = 5
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP07_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP07.CheckedChanged
        CurrLvl = 6
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP08_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP08.CheckedChanged
        CurrLvl = 7
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP09_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP09.CheckedChanged
        CurrLvl = 8
        CurrType = "P"
        SetChgFields()
    End Sub

    Private Sub optP10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optP10.CheckedChanged
        CurrLvl = 9
        CurrType = "P"
        SetChgFields()
    End Sub

    ''' <summary>
    ''' Loads the selected entry into the edit boxes and enables only the inputs that apply. Pie
    ''' slices have just a colour, the last legend level (index 4) has a multiplier but no number,
    ''' and the other levels have all three inputs.
    ''' </summary>
    Private Sub SetChgFields()
        Dim LegMult As Boolean
        Dim LegNum As Boolean
        Select Case UCase(CurrType)
            Case "P"
                LegNum = False
                LegMult = False
                txtNum.Text = ""
                txtColor.Text = tPieArr(CurrLvl)
            Case "L"
                If CurrLvl <> 4 Then
                    LegNum = True
                Else
                    LegNum = False
                End If
                LegMult = True
                ' Stored multipliers are "TB", "GB", "MB", "KB" or "bytes". LCase makes the match
                ' case-insensitive. An unrecognised value leaves the multiplier buttons as they
                ' were.
                Select Case LCase(tImgArr(CurrLvl).SizeMult)
                    Case "tb" : optTB.Checked = True
                    Case "gb" : optGB.Checked = True
                    Case "mb" : optMB.Checked = True
                    Case "kb" : optKB.Checked = True
                    Case "bytes" : optBytes.Checked = True
                End Select
                txtNum.Text = tImgArr(CurrLvl).SizeNum
                txtColor.Text = tImgArr(CurrLvl).ColorName
        End Select
        lblSize.Enabled = LegNum
        txtNum.Enabled = LegNum
        gbMult.Enabled = LegMult
        ' Filling txtNum and txtColor above fired their TextChanged handlers, which enable Change.
        ' This resets it so that simply selecting an entry does not count as an edit.
        btnChange.Enabled = False
    End Sub

    Private Sub btnSelColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelColor.Click
        Dim cc As ColorConverter

        lblMsg.Text = ""

        ' Seeds the colour dialog with the typed colour. Text that ColorConverter cannot parse
        ' falls back to black instead of raising an error.
        Try
            cc = New ColorConverter
            CD1.Color = CType(cc.ConvertFromString(txtColor.Text), Color)
        Catch ex As Exception
            CD1.Color = Drawing.Color.Black
        End Try

        If CD1.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        ' Color.Name gives the known-colour name, such as Red, or for other colours the ARGB hex
        ' form that matches the ffrrggbb format in the tooltip.
        txtColor.Text = CD1.Color.Name
    End Sub

    ''' <summary>
    ''' Stops at the first validation or save error, showing it in lblMsg and beeping.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        lblMsg.Text = EditFields()
        If lblMsg.Text <> "" Then
            Beep()
            Exit Sub
        End If
        lblMsg.Text = SaveChanges()
        If lblMsg.Text <> "" Then
            Beep()
            Exit Sub
        End If
        ' Save is disabled before DialogResult closes the form, so that FormSets_Closing sees
        ' nothing unsaved and does not prompt a second time.
        btnSave.Enabled = False
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Copies the working values into the shared settings, rebuilds the serialized legend and
    ''' palette strings, and writes the settings file. It returns an empty string on success, or the
    ''' error text from WriteSetFile. It does not validate, so both callers run EditFields first,
    ''' which uppercases and checks the key boxes.
    ''' </summary>
    Private Function SaveChanges() As String
        Dim rPW As PWRec
        Dim numlevels As String
        Dim ct As Integer

        SetRootDir = txtRootDir.Text
        SetMaxLargeFiles = txtMaxLargeFiles.Text

        ' Arrays are reference types, so after this ImgArr and tImgArr are the same array object.
        ImgArr = tImgArr 'load and store the array again
        numlevels = tImgArr.Length
        ' The legend string is the quoted level count followed by quoted colour, number and
        ' multiplier for each level. Five levels give 1 + 15 = 16 comma-separated items.
        SetLegend = DetUtil.BldQuotes(numlevels, True)
        For ct = LBound(ImgArr) To UBound(ImgArr)
            SetLegend = SetLegend & "," & DetUtil.BldQuotes(ImgArr(ct).ColorName, True)
            SetLegend = SetLegend & "," & DetUtil.BldQuotes(ImgArr(ct).SizeNum, True)
            SetLegend = SetLegend & "," & DetUtil.BldQuotes(ImgArr(ct).SizeMult, True)
        Next
        BldImageList()
        ' The tree view is handed ImgList after BldImageList, so it shows the new level colours.
        frmForm1.TV1.ImageList = ImgList

        SetPiePalette = ""
        For ct = LBound(PiePalette) To UBound(PiePalette)
            ' A comma is added before every item except the first, so the palette string has no
            ' leading comma.
            If SetPiePalette <> "" Then SetPiePalette = SetPiePalette & ","
            SetPiePalette = SetPiePalette & DetUtil.BldQuotes(tPieArr(ct), True)
        Next
        GetPiePalette()
        Dim nPerm(4) As String
        nPerm(0) = Perm1.Text
        nPerm(1) = Perm2.Text
        nPerm(2) = Perm3.Text
        nPerm(3) = Perm4.Text
        nPerm(4) = Perm5.Text
        SetProductKey = nPerm(0) & nPerm(1) & nPerm(2) & nPerm(3) & nPerm(4)
        SetTempPW = Temp1.Text + Temp2.Text + Temp3.Text

        ' numlevels is reused here to hold WriteSetFile's result. Non-empty text is an error,
        ' returned before the password is rechecked.
        numlevels = WriteSetFile()
        If numlevels <> "" Then Return numlevels

        ' After a save, an unvalidated password is checked again. If it now passes, the controls
        ' are enabled.
        If PWValid = False Then
            rPW = CheckPW()
            If rPW.PWOK = True Then
                PWValid = True
                SetCtrlEnabled(True)
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Commits the edited level or pie colour to the working copies only. It then enables Save,
    ''' because the working copies now differ from what is stored.
    ''' </summary>
    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        Dim errmsg As String

        errmsg = EditLegendPie()
        If errmsg <> "" Then
            lblMsg.Text = errmsg
            Beep()
            Exit Sub
        End If
        lblMsg.Text = ""

        Select Case UCase(CurrType)
            Case "L" : ChangeLvl()
            Case "P" : ChangePie()
        End Select
        btnChange.Enabled = False
        btnSave.Enabled = True
    End Sub

    ''' <summary>
    ''' SizeNum comes straight from txtNum. For the last level that box is disabled, so whatever
    ''' text SetChgFields loaded is kept.
    ''' </summary>
    Private Sub ChangeLvl()
        tImgArr(CurrLvl).SizeNum = txtNum.Text
        If optTB.Checked = True Then tImgArr(CurrLvl).SizeMult = "TB"
        If optGB.Checked = True Then tImgArr(CurrLvl).SizeMult = "GB"
        If optMB.Checked = True Then tImgArr(CurrLvl).SizeMult = "MB"
        If optKB.Checked = True Then tImgArr(CurrLvl).SizeMult = "KB"
        If optBytes.Checked = True Then tImgArr(CurrLvl).SizeMult = "bytes"
        tImgArr(CurrLvl).ColorName = txtColor.Text
        ' Only this level's image is rebuilt from the new colour, but all five preview rows are
        ' redrawn.
        tImgList.Images(CurrLvl) = DetUtil.BldImage(txtColor.Text)

        SetLvlImage(lblL01, pbL01, tImgList, tImgArr, 0)
        SetLvlImage(lblL02, pbL02, tImgList, tImgArr, 1)
        SetLvlImage(lblL03, pbL03, tImgList, tImgArr, 2)
        SetLvlImage(lblL04, pbL04, tImgList, tImgArr, 3)
        SetLvlImage(lblL05, pbL05, tImgList, tImgArr, 4)
    End Sub

    Private Sub ChangePie()
        tPieArr(CurrLvl) = txtColor.Text
        Select Case CurrLvl
            Case 0 : Call SetPieImage(pbP01, txtColor.Text)
            Case 1 : Call SetPieImage(pbP02, txtColor.Text)
            Case 2 : Call SetPieImage(pbP03, txtColor.Text)
            Case 3 : Call SetPieImage(pbP04, txtColor.Text)
            Case 4 : Call SetPieImage(pbP05, txtColor.Text)
            Case 5 : Call SetPieImage(pbP06, txtColor.Text)
            Case 6 : Call SetPieImage(pbP07, txtColor.Text)
            Case 7 : Call SetPieImage(pbP08, txtColor.Text)
            Case 8 : Call SetPieImage(pbP09, txtColor.Text)
            Case 9 : Call SetPieImage(pbP10, txtColor.Text)
        End Select
        ' Asks the main form's pie chart to repaint.
        frmForm1.pbChartPie.Invalidate()
    End Sub

    ''' <summary>
    ''' Checks the general fields in screen order. The first failure focuses its box and returns its
    ''' message, and an empty string means every check passed. Text boxes are trimmed or uppercased
    ''' in place as a side effect.
    ''' </summary>
    Private Function EditFields() As String
        Dim ct As Integer
        Dim pKey As String
        Dim tStr As String

        txtRootDir.Text = Trim(txtRootDir.Text)
        If txtRootDir.Text = "" Then
            txtRootDir.Focus()
            Return ("Value cannot be spaces.")
        End If
        Dim DI As System.IO.DirectoryInfo
        Dim errmsg As String
        Try
            ' The DirectoryInfo constructor throws on a malformed path. That case is reported
            ' separately from a well-formed path that does not exist.
            DI = New System.IO.DirectoryInfo(txtRootDir.Text)
        Catch ex As Exception
            txtRootDir.Focus()
            Return ("Directory must be in a valid format.")
        End Try
        If Not DI.Exists Then
            txtRootDir.Focus()
            Return ("Directory not found.")
        End If

        txtMaxLargeFiles.Text = Trim(txtMaxLargeFiles.Text)
        errmsg = DetUtil.CheckDigits(txtMaxLargeFiles.Text)
        If errmsg <> "" Then
            txtMaxLargeFiles.Focus()
            Return (errmsg)
        End If
        ' Runs after CheckDigits, and rejects negative values by their numeric value.
        If Val(txtMaxLargeFiles.Text) < 0 Then
            txtMaxLargeFiles.Focus()
            Return ("Value must be >= zero.")
        End If

        Perm1.Text = UCase(Perm1.Text)
        Perm2.Text = UCase(Perm2.Text)
        Perm3.Text = UCase(Perm3.Text)
        Perm4.Text = UCase(Perm4.Text)
        Perm5.Text = UCase(Perm5.Text)
        Dim nPerm(4) As String
        nPerm(0) = Perm1.Text
        nPerm(1) = Perm2.Text
        nPerm(2) = Perm3.Text
        nPerm(3) = Perm4.Text
        nPerm(4) = Perm5.Text
        pKey = nPerm(0) & nPerm(1) & nPerm(2) & nPerm(3) & nPerm(4)
        ' An all-blank key is accepted, so the key can be cleared. The length check uses the
        ' untrimmed text, so boxes holding 20 characters in total are rejected.
        If Trim(pKey) <> "" Then
            If Len(pKey) <> 25 Then
                Perm1.Focus()
                Return ("Product Key must be 25 characters, A-Z or 0-9 (or blank)")
            Else
                For ct = 1 To 25
                    ' The allowed set has no letter O, so a key containing O fails even though the
                    ' message says A-Z.
                    If InStr("ABCDEFGHIJKLMNPQRSTUVWXYZ1234567890", Mid(pKey, ct, 1)) = 0 Then
                        Perm1.Focus()
                        Return ("Product Key must be 25 characters, A-Z, or 0-9 (or blank)")
                    End If
                Next
            End If
        End If

        Temp1.Text = UCase(Temp1.Text)
        Temp2.Text = UCase(Temp2.Text)
        Temp3.Text = UCase(Temp3.Text)
        tStr = Temp1.Text + Temp2.Text + Temp3.Text
        ' The temporary key must be blank or exactly 12 hex digits after uppercasing.
        ' "00ff12ab34cd" becomes "00FF12AB34CD" and passes, while a G anywhere fails.
        If Trim(tStr) <> "" Then
            If Len(tStr) <> 12 Then
                Temp1.Focus()
                Return ("Temporary Key must be 12 hex digits, 0-F")
            Else
                For ct = 1 To 12
                    If InStr("0123456789ABCDEF", Mid(tStr, ct, 1)) = 0 Then
                        Temp1.Focus()
                        Return ("Temporary Key must be 12 hex digits, 0-F")
                    End If
                Next
            End If
        End If

        Return ("")
    End Function

    ''' <summary>
    ''' Size is checked only for legend levels, and colour is checked for both legend levels and pie
    ''' slices, using DetUtil.EditColor.
    ''' </summary>
    Private Function EditLegendPie() As String
        Dim errmsg As String

        If CurrType = "L" Then
            errmsg = EditSize()
            If errmsg <> "" Then Return errmsg
        End If

        txtColor.Text = Trim(txtColor.Text)
        errmsg = DetUtil.EditColor(txtColor.Text)
        If errmsg <> "" Then
            txtColor.Focus()
            Return (errmsg)
        End If

        Return ("")
    End Function

    ''' <summary>
    ''' Builds a candidate level from the form and checks that it fits between its neighbours. This
    ''' keeps every level strictly smaller than the one above it.
    ''' </summary>
    Private Function EditSize() As String
        Dim testval As Long
        ' This local candidate record hides the field of the same name, so the working array is
        ' reached below through Me.tImgArr.
        Dim tImgArr As DiskDetUtil.LegImgRec
        Dim errmsg As String

        txtNum.Text = Trim(txtNum.Text)
        errmsg = DetUtil.CheckDigits(txtNum.Text)
        If errmsg <> "" Then
            txtNum.Focus()
            Return (errmsg)
        End If

        ' The last level (index 4) skips the 1-9999 range check, and its number is not put into
        ' the candidate. Only its multiplier is taken.
        If CurrLvl <> 4 Then
            If Val(txtNum.Text) < 1 Then
                txtNum.Focus()
                Return ("Value must be in the range 1-9999.")
            End If
            If Val(txtNum.Text) > 9999 Then
                txtNum.Focus()
                Return ("Value must be in the range 1-9999.")
            End If
            tImgArr.SizeNum = CInt(Val(txtNum.Text))
        End If
        If optTB.Checked = True Then tImgArr.SizeMult = "TB"
        If optGB.Checked = True Then tImgArr.SizeMult = "GB"
        If optMB.Checked = True Then tImgArr.SizeMult = "MB"
        If optKB.Checked = True Then tImgArr.SizeMult = "KB"
        If optBytes.Checked = True Then tImgArr.SizeMult = "bytes"

        ' Suppose level 0 is 10 GB and level 2 is 100 MB. For level 1, a value of 500 MB passes,
        ' 10 GB fails the first test because it is not below level 0, and 100 MB fails the second
        ' test because level 2 is not below it.
        testval = DetUtil.CalcSize(tImgArr)
        If CurrLvl > LBound(Me.tImgArr) Then
            If testval >= DetUtil.CalcSize(Me.tImgArr(CurrLvl - 1)) Then
                txtNum.Focus()
                Return ("Value must be smaller than the next higher level's size.")
            End If
        End If
        If CurrLvl < UBound(Me.tImgArr) Then
            If DetUtil.CalcSize(Me.tImgArr(CurrLvl + 1)) >= testval Then
                txtNum.Focus()
                Return ("Value must be greater than the next lower level's size.")
            End If
        End If

        Return ("")
    End Function

    Private Sub FormSets_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim ans As DialogResult

        'the changes are in the legend were made but not copied into the array.  handle it.
        If btnSave.Enabled = False Then Exit Sub
        ' Save being enabled is the only trigger for this prompt. An edit typed into the level
        ' fields but never registered with Change does not enable Save by itself, so on its own it
        ' closes without a prompt.
        ans = MessageBox.Show("The Legend has changed." & vbCrLf & _
                                "Do you want to save the changes?", "Disk Space Detective", _
                               MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, _
                               MessageBoxDefaultButton.Button1)
        Select Case ans
            Case DialogResult.Yes
                ' Yes takes the same validate-then-save path as btnSave. Any error cancels the
                ' close and stays visible in lblMsg.
                lblMsg.Text = EditFields()
                If lblMsg.Text <> "" Then
                    e.Cancel = True
                    Exit Sub
                End If
                lblMsg.Text = SaveChanges()
                If lblMsg.Text <> "" Then
                    e.Cancel = True
                    Exit Sub
                End If
                e.Cancel = False 'close the form
            Case DialogResult.No
                e.Cancel = False 'close the form
            Case DialogResult.Cancel
                e.Cancel = True 'don't close the form
        End Select
    End Sub

    ' the controls that flag the change button as "on"

    Private Sub txtNum_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNum.TextChanged
        ' Any edit to a level or colour input enables Change. These handlers also fire when
        ' SetChgFields fills the boxes, and it then disables Change again.
        btnChange.Enabled = True
    End Sub

    Private Sub optBytes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optBytes.CheckedChanged
        btnChange.Enabled = True
    End Sub

    Private Sub optKB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optKB.CheckedChanged
        btnChange.Enabled = True
    End Sub

    Private Sub optMB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optMB.CheckedChanged
        btnChange.Enabled = True
    End Sub

    Private Sub optGB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optGB.CheckedChanged
        btnChange.Enabled = True
    End Sub

    Private Sub optTB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTB.CheckedChanged
        btnChange.Enabled = True
    End Sub

    Private Sub txtColor_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtColor.TextChanged
        btnChange.Enabled = True
    End Sub

    ' the controls that flag the Save button as dirty 
    Private Sub txtRootDir_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRootDir.TextChanged
        ' Each change to a general field or key box marks the form as unsaved. These also fire
        ' during Load, which clears Save at its end.
        btnSave.Enabled = True
    End Sub

    Private Sub txtMaxLargeFiles_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxLargeFiles.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub Perm1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Perm1.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub Perm2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Perm2.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub Perm3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Perm3.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub Perm4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Perm4.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub Perm5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Perm5.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub Temp1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Temp1.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub Temp2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Temp2.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub Temp3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Temp3.TextChanged
        btnSave.Enabled = True
    End Sub

    Private Sub btnBrzRootDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrzRootDir.Click
        FBD1.Description = "Select a Root:"
        FBD1.RootFolder = Environment.SpecialFolder.Desktop
        ' Starts the browser at the current text. Cancel leaves the text unchanged, and OK
        ' replaces it, which enables Save through txtRootDir_TextChanged.
        FBD1.SelectedPath = txtRootDir.Text
        If FBD1.ShowDialog() = DialogResult.OK Then
            txtRootDir.Text = FBD1.SelectedPath
        End If
    End Sub

    Private Sub btnProductKeyEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProductEnableSet.Click
        ' Unlocking alone does not enable Save. That happens only once a key box is edited.
        SetPKEnabled(True)
    End Sub

    Private Sub btnShowKnown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowKnown.Click
        ' Opens the known-colour list modally. Nothing chosen there is passed back to this form.
        frmShowKnownColors.ShowDialog()
    End Sub

End Class
