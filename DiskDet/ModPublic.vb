' Scans a directory tree into a TreeView, sizing each folder from its files and subfolders, and
' keeps a running list of the largest files. It also builds the legend and pie images, reads and
' writes Settings.inf, and checks the product key or trial expiry. All of these share state
' through the module's public fields. GetSettings fills ImgArr, and BldImageList turns it into
' ImgList and sets ImgSizeErrOff, so both should run before BldTree. During a scan,
' Application.DoEvents lets the form change CnlPend, and each recursion level then returns Nothing
' up to BldTree.
Imports System.IO
Imports DiskDetUtil

Friend Module ModPublic
	Public frmForm1 As Form1
	''' <summary>
	''' The permitted key alphabet of 35 characters. A character's 1-based position is its digit
	''' value in ChkFld, and 35 is the modulus used for check characters.
	''' </summary>
	Public Const OffsetChars As String = "ABCDEFGHIJKLMNPQRSTUVWXYZ1234567890"
	Public SetRootDir As String
	Public SetMaxLargeFiles As Int32
	Public SetProductKey As String
	Public SetTempPW As String
	Public SetProductRel As QUAVABEXVersion
	Public SetPiePalette As String
	Public SetLegend As String
	Public PWValid As Boolean
	Public strPiePalette() As String
	Public PiePalette() As SolidBrush
	''' <summary>
	''' Index in ImgList of the "?" image, which BldSizeErrImg appends after the size images.
	''' </summary>
	Public ImgSizeErrOff As Int32
	Public EMsg As String
	Public ImgArr() As LegImgRec
	Public BldActive As Boolean
	Public CnlPend As Boolean
	Public SelNode As TreeNode
	''' <summary>
	''' Cap on LargeFileArr entries; AddLargeFile records nothing when it is below 1.
	''' </summary>
	Public LFMaxEnt As Int32
	''' <summary>
	''' Smallest Size held in LargeFileArr, so files too small for a full list can be rejected
	''' without scanning it.
	''' </summary>
	Public LFSmallest As Long
	Public LargeFileArr() As LargeFileRec
	Private iRC As Int32
	''' <summary>
	''' Highest number of times any one character may appear in a product key.
	''' </summary>
	Private Const MaxChars As Integer = 5
	Public frmLegend As New FormLegend
	Public frmSkipped As New FormSkipped
	Public frmSets As New FormSets
	Public frmLargeFiles As New FormLargeFiles
	Public frmShowKnownColors As New FormShowKnownColors
	Public DetUtil As New DiskDetUtil.DiskDetUtil
	Public DftTempPW As String = "F1F2F3F4F5F6"
	Public ImgList As New ImageList
	''' <summary>
	''' Comparer that ProcessSubDir uses to order subfolders from largest to smallest total.
	''' </summary>
	Public myReverserClass1 As myReverserClass = New myReverserClass()
	Public ReadOnly ProductKeyCode As Int32 = 3
	Public ReadOnly RegMult As Int32 = 135
	Public ReadOnly regTempPW As String = "TempPW"
	''' <summary>
	''' Returns "" on success, the exception message if DirectoryInfo rejects the path, or Nothing
	''' if CnlPend was set during the scan. On cancel the TreeView is left empty. BldActive is True
	''' only while the build runs.
	''' </summary>
	Public Function BldTree(ByVal inPath As String, ByRef inTV As TreeView) As String
		Dim DI As DirectoryInfo
		Dim NewNode As TreeNode
		BldActive = True
		CnlPend = False
		inTV.Nodes.Clear()
		frmSkipped.txtSkipped.Text = ""
		' Skip counters start at zero; ProcessSubDir raises them with Val on the label text.
		frmForm1.lblSkipDir.Text = 0
		frmForm1.lblSkipFile.Text = 0
		Try
			DI = New DirectoryInfo(inPath)
		Catch e As Exception
			BldActive = False
			Return e.Message
		End Try
		NewNode = ProcessSubDir(DI)
		If CnlPend Then
			BldActive = False
			Return Nothing
		Else
			inTV.Nodes.Add(NewNode)
			BldActive = False
			Return ""
		End If
	End Function
	''' <summary>
	''' Builds a node post-order: every subfolder is processed recursively first, then files are
	''' counted, then children are sorted by size and the totals are stored in the node's Tag as
	''' NodeData.
	''' </summary>
	Public Function ProcessSubDir(ByVal inDir As DirectoryInfo) As TreeNode
		Dim SubListSub() As DirectoryInfo
		Dim CurSD As DirectoryInfo
		Dim ListFile() As FileInfo
		Dim CurF As FileInfo
		Dim CompleteFileSize As Int64
		Dim CurTN As New TreeNode
		Dim NodeVals As New NodeData
		' SubNode and SubSize are parallel arrays that begin with one slot. They grow only when
		' iSN > 0, so slot iSN always exists before it is assigned.
		Dim SubNode(0) As TreeNode
		Dim SubSize(0) As Int64
		Dim TempDirName As String
		Dim i As Long
		Dim iSN As Int64
		Dim CurNodeVals As NodeData

		frmForm1.SBP1.Text = inDir.FullName
		' Lets queued UI events run, so the status text repaints and CnlPend can change mid-scan.
		Application.DoEvents()

		CurTN.Text = inDir.Name
		NodeVals.Name = inDir.Name

		iSN = 0
		Try
			' If this throws, SubListSub stays Nothing and the subfolder loop is skipped. The
			' failure is shown in the label and the list, but it is not added to NumSkipDirs.
			SubListSub = inDir.GetDirectories
		Catch e As Exception
			Try
				NodeVals.SizeErr = True
				frmForm1.lblSkipDir.Text = Val(frmForm1.lblSkipDir.Text) + 1
				AddSkipped("Error retrieving subdirectories, ", inDir.FullName, e.Message)
			Catch ex As Exception
			End Try
		End Try
		If Not (SubListSub Is Nothing) Then
			Try
				For Each CurSD In SubListSub
					CurNodeVals = Nothing
					If iSN > 0 Then
						ReDim Preserve SubNode(iSN)
						ReDim Preserve SubSize(iSN)
					End If
					SubNode(iSN) = ProcessSubDir(CurSD)
					' A cancel unwinds every level without adding partial nodes.
					If CnlPend Then Return Nothing
					NodeVals.NumSubDirs += 1
					CurNodeVals = SubNode(iSN).Tag
					NodeVals.SubDirSize += CurNodeVals.SubTotSize
					SubSize(iSN) = CurNodeVals.SubTotSize
					iSN += 1
					' A child's own skips plus its descendants' skips, so SubSkip counts cover the
					' whole subtree below this folder.
					NodeVals.SubSkipDirs += CurNodeVals.NumSkipDirs + CurNodeVals.SubSkipDirs
					NodeVals.SubSkipFiles += CurNodeVals.NumSkipFiles + CurNodeVals.SubSkipFiles
				Next
			Catch e As Exception
				' An exception ends the loop. Subfolders already processed keep their nodes and
				' sizes; the rest are not visited.
				NodeVals.SizeErr = True
				NodeVals.NumSkipDirs += 1
				frmForm1.lblSkipDir.Text = Val(frmForm1.lblSkipDir.Text) + 1
				Try
					If Not (CurSD Is Nothing) Then
						TempDirName = CurSD.FullName
					Else
						TempDirName = inDir.FullName
					End If
					AddSkipped("Error processing subdirectory ", TempDirName, e.Message)
				Catch ex As Exception
				End Try
			End Try
		End If

		If CnlPend Then Return Nothing
		Try
			ListFile = inDir.GetFiles
		Catch e As Exception
			Try
				NodeVals.SizeErr = True
				frmForm1.lblSkipDir.Text = Val(frmForm1.lblSkipDir.Text) + 1
				AddSkipped("Error retrieving files, ", inDir.FullName, e.Message)
			Catch ex As Exception
			End Try
		End Try
		If Not (ListFile Is Nothing) Then
			Try
				' Each file adds to the count and size, and is offered to the largest-files list.
				' The first failure ends the loop, so NumSkipFiles is at most 1 per folder.
				For Each CurF In inDir.GetFiles
					CompleteFileSize = CurF.Length
					NodeVals.NumFiles += 1
					NodeVals.SubFileSize += CompleteFileSize
					AddLargeFile(CurF)
				Next
			Catch e As Exception
				NodeVals.SizeErr = True
				NodeVals.NumSkipFiles += 1
				frmForm1.lblSkipFile.Text = Val(frmForm1.lblSkipFile.Text) + NodeVals.NumSkipFiles
				Try
					If Not (CurF Is Nothing) Then
						TempDirName = CurF.FullName
					Else
						TempDirName = inDir.FullName
					End If
					AddSkipped("Error processing file ", TempDirName, e.Message)
				Catch ex As Exception
				End Try
			End Try
		End If

		If iSN > 0 Then
			' Sorts the first iSN sizes and reorders SubNode in step. The reversed comparer puts
			' the largest first: sizes 10, 300, 50 give nodes in the order 300, 50, 10.
			Array.Sort(SubSize, SubNode, 0, iSN, myReverserClass1)
			For i = 0 To iSN - 1
				CurTN.Nodes.Add(SubNode(i))
			Next
		End If
		' Example: files of 100 and 200 plus subfolders totalling 700 give a SubTotSize of 1000,
		' which the parent then adds to its SubDirSize.
		NodeVals.SubTotSize = NodeVals.SubDirSize + NodeVals.SubFileSize
		CurTN.Text += " " & DetUtil.CvtSizes(NodeVals.SubTotSize)

		' Any error in this folder shows the "?" image whatever its size.
		If NodeVals.SizeErr Then
			CurTN.ImageIndex = ImgSizeErrOff
			CurTN.SelectedImageIndex = ImgSizeErrOff
		Else
			SetImageTV(CurTN, NodeVals.SubTotSize)
		End If

		CurTN.Tag = NodeVals
		Return CurTN
	End Function
	''' <summary>
	''' Keeps up to LFMaxEnt files, unordered, and replaces the smallest when full. Example with a
	''' cap of 3: sizes 5, 9, 7 (smallest 5); adding 8 replaces 5, giving 8, 9, 7 with smallest 7; a
	''' later 6 is rejected.
	''' </summary>
	Public Sub AddLargeFile(ByVal inFI As FileInfo)
		Dim iCntLF As Int32
		Dim SmlSz As Long
		Dim iSml As Int32
		Dim i As Int32
		If LFMaxEnt < 1 Then Exit Sub
		If LargeFileArr Is Nothing Then
			iCntLF = 0
		Else
			iCntLF = LargeFileArr.Length
		End If
		' A file equal to the current smallest is not added once the list is full.
		If (inFI.Length <= LFSmallest) And (iCntLF = LFMaxEnt) Then Exit Sub
		If iCntLF = LFMaxEnt Then
			SmlSz = Long.MaxValue
			' Finds the first entry with the least Size.
			For i = LBound(LargeFileArr) To UBound(LargeFileArr)
				If LargeFileArr(i).Size < SmlSz Then
					SmlSz = LargeFileArr(i).Size
					iSml = i
				End If
			Next
			LargeFileArr(iSml).DirName = inFI.DirectoryName
			LargeFileArr(iSml).FileName = inFI.Name
			LargeFileArr(iSml).Size = inFI.Length

			' Recomputed because the replaced entry may no longer be the smallest.
			LFSmallest = Long.MaxValue
			For i = LBound(LargeFileArr) To UBound(LargeFileArr)
				If LargeFileArr(i).Size < LFSmallest Then LFSmallest = LargeFileArr(i).Size
			Next
		Else
			If LargeFileArr Is Nothing Then
				ReDim LargeFileArr(0)
			Else
				' ReDim to the old Length adds exactly one slot at the end.
				ReDim Preserve LargeFileArr(LargeFileArr.Length)
			End If
			LargeFileArr(UBound(LargeFileArr)).DirName = inFI.DirectoryName
			LargeFileArr(UBound(LargeFileArr)).FileName = inFI.Name
			LargeFileArr(UBound(LargeFileArr)).Size = inFI.Length
			If LFSmallest > inFI.Length Then LFSmallest = inFI.Length
		End If
	End Sub
	''' <summary>
	''' Image i matches ImgArr(i), so a legend index can be used directly as an image index. The
	''' error image is appended last.
	''' </summary>
	Public Sub BldImageList()
		Dim i As Int32
		ImgList = New ImageList
		If ImgArr Is Nothing Then ImgArr = DetUtil.BldDftImgTbl()
		For i = LBound(ImgArr) To UBound(ImgArr)
			ImgList.Images.Add(DetUtil.BldImage(ImgArr(i).ColorName))
		Next
		BldSizeErrImg()
	End Sub
	''' <summary>
	''' Draws a 16x16 gold box with a bold "?" and records its index in ImgSizeErrOff.
	''' </summary>
	Private Sub BldSizeErrImg()
		Dim G As Graphics
		Dim Bmp As Bitmap
		Dim MyFont As Font
		Bmp = New Bitmap(16, 16)
		G = Graphics.FromImage(Bmp)
		MyFont = New Font("Times New Roman", 10, FontStyle.Bold)
		Dim BoxPen As New Pen(Color.Black)
		Dim FillBrush As New SolidBrush(DetUtil.GetColor("Gold"))
		G.DrawRectangle(BoxPen, 1, 1, 14, 14)
		G.FillRectangle(FillBrush, 2, 2, 13, 13)
		G.DrawString("?", MyFont, Brushes.Black, 3, 1)
		BoxPen.Dispose() : FillBrush.Dispose() : MyFont.Dispose() : G.Dispose()
		ImgList.Images.Add(Bmp)
		ImgSizeErrOff = ImgList.Images.Count - 1
	End Sub
	Public Sub SetImageTV(ByRef inNode As TreeNode, ByVal inSize As Long)
		Dim Indx As Int32
		Indx = CalcImgLvl(inSize)
		inNode.ImageIndex = Indx
		inNode.SelectedImageIndex = Indx
	End Sub
	Public Sub SetImageLV(ByRef inNode As ListViewItem, ByVal inSize As Long)
		Dim Indx As Int32
		Indx = CalcImgLvl(inSize)
		inNode.ImageIndex = Indx
	End Sub
	''' <summary>
	''' Returns the first index whose CalcSize threshold is at most inSize, so the result depends on
	''' ImgArr's order. With thresholds 1000, 100 and 10, a size of 150 gives 1; a size of 5 matches
	''' none and falls back to 0.
	''' </summary>
	Private Function CalcImgLvl(ByVal inSize As Long) As Int32
		Dim i As Long
		Dim ChkSize As Long
		For i = LBound(ImgArr) To UBound(ImgArr)
			ChkSize = DetUtil.CalcSize(ImgArr(i))
			If inSize >= ChkSize Then Return i
		Next
		Return 0
	End Function
	''' <summary>
	''' Defaults are applied only when the file was read. If it cannot be opened, or a line is not
	''' Setting=value, the error is returned and nothing is defaulted.
	''' </summary>
	Public Function GetSettings() As String
		Dim DD As String
		DD = ReadSetFile()
		If DD <> "" Then Return DD
		' The SystemDrive value (for example "C:") plus a backslash gives the drive root.
		If SetRootDir = "" Then SetRootDir = System.Environment.GetEnvironmentVariable("SystemDrive") & "\"
		If SetProductRel Is Nothing Then SetProductRel = New QUAVABEXVersion("2.0.0000")
		If PiePalette Is Nothing Then BldDftPiePalette()
		If ImgArr Is Nothing Then ImgArr = DetUtil.BldDftImgTbl
		Return ""
	End Function
	''' <summary>
	''' Reads settings line by line and applies each known one at once. It returns an error text at
	''' the first malformed line; settings read before that stay applied. dd stays Nothing when
	''' every line parses, and VB string comparison treats that as equal to "" in GetSettings.
	''' </summary>
	Public Function ReadSetFile() As String
		Dim ip As StreamReader
		Dim i As Int32
		Dim LI As String
		Dim dd As String
		Dim iEq As Int32
		Dim SetVal As String
		Dim SetFld As String
		i = 0
		Try
			ip = New System.IO.StreamReader("Settings.inf")
		Catch e As Exception
			Return "Error opening file:" & e.Message
		End Try
		While ip.Peek <> -1
			LI = ip.ReadLine()
			i += 1
			If LI = "" Then
			Else
				iEq = InStr(LI, "=")
				Select Case iEq
				' InStr is 1-based: 0 means no "=", 1 means an empty name, and LI.Length means an
				' empty value. For "RootDir=D:\", iEq is 8, giving the name "RootDir" and the
				' value "D:\".
				Case 0, 1, LI.Length
					dd = "Line must be in the format Setting=value"
					Exit While
				End Select

				SetFld = Mid(LI, 1, iEq - 1)
				SetVal = Mid(LI, iEq + 1)
				' After the outer quotes are trimmed, doubled quote characters inside the value
				' collapse to one.
				SetVal = DetUtil.TrimQuotes(SetVal).Replace(Chr(34) & Chr(34), Chr(34))
				SetFld = LCase(DetUtil.TrimQuotes(SetFld))

				' Names match case-insensitively; unknown names are ignored.
				Select Case LCase(SetFld)
				Case "rootdir"
					SetRootDir = SetVal
				Case "maxlargefiles"
					Try
						' A non-numeric value leaves the previous SetMaxLargeFiles unchanged.
						SetMaxLargeFiles = CInt(SetVal)
					Catch e As Exception
					End Try
				Case "productkey"
					SetProductKey = SetVal
				Case "temppw"
					SetTempPW = SetVal
				Case "productrel"
					Try
						SetProductRel = New QUAVABEXVersion(SetVal)
					Catch ex As Exception
					End Try
				Case "piepalette"
					SetPiePalette = SetVal
					' Parsed at once, so a rejected palette leaves PiePalette as Nothing and
					' GetSettings then builds the default.
					GetPiePalette()
				Case "legend"
					SetLegend = SetVal
					ImgArr = DetUtil.GetLegend(SetLegend)
				End Select
			End If
		End While
		Try
			ip.Close()
		Catch e As Exception
		End Try
		Return dd
	End Function
	''' <summary>
	''' Clears both palette arrays, then builds new ones in locals. They are committed only if every
	''' color passes EditColor and the count is at least DftPiePalette.Length. Otherwise both arrays
	''' stay Nothing.
	''' </summary>
	Public Sub GetPiePalette()
		Dim strClr As String
		Dim RetVal As String
		Dim ClrPtr As String
		Dim NewPalette() As SolidBrush
		Dim NewStrPalette() As String

		PiePalette = Nothing
		strPiePalette = Nothing

		ClrPtr = SetPiePalette

		Select Case ClrPtr
		Case ""
		Case Else
			' The loop ends only when ClrPtr becomes empty, so each ParseStr call must consume
			' part of it.
			Do While ClrPtr > ""
				DetUtil.ParseStr(ClrPtr, strClr, ",")
				Try
					strClr = DetUtil.TrimQuotes(strClr)
				Catch e As Exception
					Exit Sub
				End Try
				RetVal = DetUtil.EditColor(strClr)
				If RetVal <> "" Then Exit Sub
				If NewStrPalette Is Nothing Then
					ReDim NewStrPalette(0)
					ReDim NewPalette(0)
				Else
					' Both arrays are grown from NewPalette.Length so they stay the same size.
					ReDim Preserve NewStrPalette(NewPalette.Length)
					ReDim Preserve NewPalette(NewPalette.Length)
				End If
				NewStrPalette(UBound(NewStrPalette)) = strClr
				NewPalette(UBound(NewPalette)) = New SolidBrush(DetUtil.GetColor(strClr))
			Loop
			If NewPalette.Length < DetUtil.DftPiePalette.Length Then Exit Sub
			PiePalette = NewPalette
			strPiePalette = NewStrPalette
		End Select
	End Sub
	''' <summary>
	''' Uses the default brushes and derives matching color names with ColorConverter, so
	''' strPiePalette(i) names PiePalette(i).
	''' </summary>
	Private Sub BldDftPiePalette()
		Dim i As Int32
		Dim CC As New System.Drawing.ColorConverter
		PiePalette = DetUtil.DftPiePalette
		ReDim strPiePalette(UBound(PiePalette))
		For i = LBound(strPiePalette) To UBound(strPiePalette)
			strPiePalette(i) = CC.ConvertToString(PiePalette(i).Color)
		Next
	End Sub
	''' <summary>
	''' Overwrites Settings.inf with every setting as a quoted name=value pair that ReadSetFile can
	''' parse. Errors from individual WriteSetLine calls are ignored, so only an open failure is
	''' reported.
	''' </summary>
	Public Function WriteSetFile() As String
		Dim op As StreamWriter
		Try
			op = New System.IO.StreamWriter("Settings.inf", False)
		Catch e As Exception
			Return "Error opening file:" & e.Message
		End Try
		WriteSetLine(op, "ProductRel", SetProductRel.DotDec)
		WriteSetLine(op, "RootDir", SetRootDir)
		' The Int32 is converted to text implicitly by the String parameter.
		WriteSetLine(op, "MaxLargeFiles", SetMaxLargeFiles)
		WriteSetLine(op, "ProductKey", SetProductKey)
		WriteSetLine(op, "TempPW", SetTempPW)
		WriteSetLine(op, "PiePalette", SetPiePalette)
		WriteSetLine(op, "Legend", SetLegend)
		Try
			op.Close()
		Catch ex As Exception
		End Try
		Return vbNullString
	End Function
	Public Function WriteSetLine(ByRef inSW As StreamWriter, ByVal inSet As String, ByVal inVal As String) As String
		Try
			inSW.WriteLine(DetUtil.BldQuotes(inSet, True) & "=" & DetUtil.BldQuotes(inVal, True))
		Catch e As Exception
			Return "Error writing settings file: " & e.Message
		End Try
		Return ""
	End Function
	''' <summary>
	''' Appends one line per skipped item, with a newline placed only between entries.
	''' </summary>
	Public Sub AddSkipped(ByVal inHdr As String, ByVal inDir As String, ByVal inVal As String)
		If frmSkipped.txtSkipped.Text <> "" Then frmSkipped.txtSkipped.Text += vbNewLine
		frmSkipped.txtSkipped.Text += inHdr & inDir & ": " & inVal
	End Sub
	''' <summary>
	''' Uses one index into both the image list and the legend table; this relies on BldImageList
	''' building them in the same order.
	''' </summary>
	Public Sub SetLvlImage(ByRef inLbl As Label, ByRef inPB As PictureBox, ByVal inImgList As ImageList, ByVal inImgArr() As LegImgRec, ByVal inIndex As Int32)
		inLbl.Text = "> " & inImgArr(inIndex).SizeNum & " " & inImgArr(inIndex).SizeMult
		inPB.Image = inImgList.Images(inIndex)
	End Sub
	Public Sub SetPieImage(ByRef inPB As PictureBox, ByVal inColor As String)
		inPB.Image = DetUtil.BldImage(inColor)
	End Sub
	''' <summary>
	''' Resource names carry the assembly's namespace prefix. The prefix is taken from the text
	''' before the first dot of the first resource name, and inName is appended; for example
	''' "DiskDet.Logo.png" and "icon.bmp" give "DiskDet.icon.bmp". Matching is case-insensitive. Any
	''' exception, including when no name matches, returns Nothing.
	''' </summary>
	Public Function LoadEmbImage(ByVal inName As String) As System.Drawing.Image
		Dim LImage As System.Drawing.Image
		Dim LFullName As String
		Dim ResName As String
		Dim nm As String
		Dim ResStream As System.IO.Stream
		Dim Assy As System.Reflection.Assembly
		Dim names() As String
		Try
			Assy = System.Reflection.Assembly.GetExecutingAssembly()
			names = Assy.GetManifestResourceNames()
			nm = Mid(names(0), 1, InStr(names(0), ".") - 1) & "." & inName
			For Each LFullName In names
				If LCase(LFullName) = LCase(nm) Then
					ResName = LFullName
					Exit For
				End If
			Next
			ResStream = Assy.GetManifestResourceStream(ResName)
			LImage = System.Drawing.Image.FromStream(ResStream)
		Catch ex As Exception
			GoTo ErrOut
		End Try
ExitOK:
		Return LImage
ErrOut:
		LImage = Nothing
		GoTo ExitOK
	End Function
	''' <summary>
	''' Has the UnhandledException handler signature; it shows the message and stack trace.
	''' </summary>
	Public Sub GlobalErrHandler(ByVal sender As Object, ByVal args As System.UnhandledExceptionEventArgs)
		Dim E As Exception
		E = CType(args.ExceptionObject, Exception)
		MessageBox.Show("Unhandled exception occured: " & E.Message & vbNewLine & E.StackTrace, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
	End Sub
	''' <summary>
	''' A valid product key resets SetTempPW to the default, saves it, and returns PWOK. Otherwise,
	''' a default SetTempPW starts a trial: an expiry 30 days ahead, moved off weekends, is encoded
	''' and saved. A stored code that fails to decode or has passed its date returns the default
	''' PWRec, with PWOK False.
	''' </summary>
	Public Function CheckPW() As PWRec
		Dim NewPW As String
		Dim ExpDate As Date
		Dim dd As String = "OK"
		NewPW = "NO"
		Dim Ftxt As StreamReader
		EMsg = ""
		Dim iCnt As Int32
		Dim LI As String
		Dim i As Int32
		Dim CurDir As DirectoryInfo
		Dim PWR As PWRec
		dd = CheckProductKey(SetProductKey, ProductKeyCode)
		If dd = "" Then
			If SetTempPW <> DftTempPW Then
				SetTempPW = DftTempPW
				EMsg = WriteSetFile()
			End If
			PWR.PWOK = True
			Return PWR
		End If
		If SetTempPW = "F1F2F3F4F5F6" Then
			ExpDate = Date.Today.AddDays(30)
			' If today plus 30 lands on a Saturday, expiry moves to Monday and NumDays becomes 32.
			While ExpDate.DayOfWeek = DayOfWeek.Saturday Or ExpDate.DayOfWeek = DayOfWeek.Sunday
				ExpDate = ExpDate.AddDays(1)
			End While
			' Characters 3 to 8 of BldDate's output are the two-digit year, month and day.
			dd = Mid(BldDate(ExpDate), 3, 6)
			SetTempPW = CalcPWExpDate(dd)
			EMsg = WriteSetFile()
		Else
			dd = ChkExpDate(SetTempPW, ExpDate)
			If dd <> "" Then Return PWR
		End If
		PWR.PWOK = True
		PWR.SendWarn = True
		Dim NT As TimeSpan = ExpDate.Subtract(Date.Today)
		PWR.NumDays = NT.Days
		Return PWR
	End Function
	''' <summary>
	''' Returns year, then two digits each for month, day, hour, minute and second.
	''' </summary>
	Public Function BldDate(ByVal inDate As Date) As String
		Return inDate.Year & DetUtil.ZeroFill(inDate.Month, 2) & DetUtil.ZeroFill(inDate.Day, 2) & _
			DetUtil.ZeroFill(inDate.Hour, 2) & DetUtil.ZeroFill(inDate.Minute, 2) & DetUtil.ZeroFill(inDate.Second, 2)
	End Function
	''' <summary>
	''' Rearranges the six date digits with TransDate and pads them to 8 bytes to match Prod. PWD04
	''' combines the two, and the first 12 hex characters are kept, which is the length ChkExpDate
	''' requires.
	''' </summary>
	Public Function CalcPWExpDate(ByVal inDate As String) As String
		Dim Prod As String
		Dim bProd() As Byte
		Dim bSer() As Byte
		Dim bRes() As Byte
		Prod = "12345678"
		bProd = System.Text.Encoding.ASCII.GetBytes(Prod)
		bSer = System.Text.Encoding.ASCII.GetBytes(TransDate(inDate) & "  ")
		bRes = PWD04(bProd, bSer)
		Return Mid(DetUtil.ToHex(bRes), 1, 12)
	End Function
	''' <summary>
	''' For each byte of prod, the result is (Not serial) Xor prod, rebuilt bit by bit; BitArray
	''' stores bit 0 of each byte first. Applying it twice with the same prod returns the input. For
	''' example, serial 0x0F and prod 0x33 give 0xC3, and 0xC3 gives 0x0F back, which is why
	''' ChkExpDate can reuse it.
	''' </summary>
	Private Function PWD04(ByVal prod() As Byte, ByVal serial() As Byte) As Byte()
		Dim i As Int32
		Dim j As Int32
		Dim k As Int32
		Dim P1 As BitArray
		Dim P2 As BitArray
		Dim P3(prod.Length - 1) As Byte
		P3 = serial
		P1 = New BitArray(P3)
		P3 = prod
		P2 = New BitArray(P3)
		P1 = P1.Not
		P1 = P1.Xor(P2)
		For i = 0 To prod.Length - 1
			P3(i) = 0
			For j = 7 To 0 Step -1
				k = i * 8 + j
				If P1.Get(k) Then
					P3(i) += 2 ^ j
				End If
			Next
		Next
		Return P3
	End Function
	''' <summary>
	''' Output positions 1 to 6 take input characters 5, 6, 4, 3, 1 and 2, so "ABCDEF" becomes
	''' "EFDCAB". Applying it again restores the input.
	''' </summary>
	Private Function TransDate(ByVal inVal) As String
		Dim dd As String
		dd = Space(6)
		Mid(dd, 5, 1) = Mid(inVal, 1, 1)
		Mid(dd, 1, 1) = Mid(inVal, 5, 1)
		Mid(dd, 6, 1) = Mid(inVal, 2, 1)
		Mid(dd, 2, 1) = Mid(inVal, 6, 1)
		Mid(dd, 4, 1) = Mid(inVal, 3, 1)
		Mid(dd, 3, 1) = Mid(inVal, 4, 1)
		Return dd
	End Function
	Public Sub SendBadPWRC()
		MessageBox.Show("Your trial has expired. You must enter a valid Product Key to use this product.", "Password Needed", MessageBoxButtons.OK, MessageBoxIcon.Error)
	End Sub
	Public Sub SendWarnPWRC(ByVal inNumDays As Int32)
		MessageBox.Show("Your trial will expire in " & inNumDays & " days.", "Password Needed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
	End Sub

	' This function checks whether a 25 character Product Key is valid.
	'    Chars 1-20 are four fields of five permitted characters each.
	'    Chars 21-24 are check characters for those four fields.
	Public Function CheckProductKey(ByVal inKey As String, ByVal ProdKeyCode As Int32) As String
		CheckProductKey = "The Key must be 25 characters long."
		If Len(inKey) <> 25 Then Exit Function 'Length must be 25 characters.
		CheckProductKey = CheckCharCount(inKey)    'No character may be in the string more than the maximum number of characters.
		If CheckProductKey <> "" Then Exit Function 'Exit if any character appears more than the maximum.

		'Check the four, five character fields which are permanent.
		CheckProductKey = CheckPermField1(Mid(inKey, 1, 5), ProdKeyCode)	'Characters 1-5
		If CheckProductKey <> "" Then Exit Function
		CheckProductKey = CheckPermField1(Mid(inKey, 6, 5), ProdKeyCode)	'Characters 6-10
		If CheckProductKey <> "" Then Exit Function
		CheckProductKey = CheckPermField1(Mid(inKey, 11, 5), ProdKeyCode)	'Characters 11-15
		If CheckProductKey <> "" Then Exit Function
		CheckProductKey = CheckPermField1(Mid(inKey, 16, 5), ProdKeyCode)	'Characters 16-20
		If CheckProductKey <> "" Then Exit Function

		'Check the check characters derived from the four fields.
		CheckProductKey = CheckPermField5(inKey, ProdKeyCode)	'Characters 21-24
		If CheckProductKey <> "" Then Exit Function
		CheckProductKey = Nothing
	End Function
	''' <summary>
	''' Every character is appended as a new entry even when already seen, so the earliest entry for
	''' a character carries its running total, and an occurrence past MaxChars fails. The arrays
	''' have 36 slots, enough for a 25-character key.
	''' </summary>
	Private Function CheckCharCount(ByVal inVal As String) As String
		Dim i As Integer
		Dim j As Integer
		Dim CharArr(Len(OffsetChars)) As String
		Dim CountArr(Len(OffsetChars)) As Integer
		Dim CharCount As Integer
		For i = 1 To Len(inVal)				'Each character in turn.
			For j = 1 To CharCount					   'Each value in the array.
				If CharArr(j) = Mid(inVal, i, 1) Then '... when the character is in the array...
					CountArr(j) += 1					  'Add one to the count.
					If CountArr(j) > MaxChars Then  'Too many.
						Return "Key is not valid."
					End If
				End If
			Next
			CharCount += 1
			CharArr(CharCount) = Mid(inVal, i, 1)
			CountArr(CharCount) = 1					  ' Set its count to one.
		Next
		Return ""							   ' No mismatches found.
	End Function
	Private Function CheckPermField1(ByVal inVal As String, ByVal ProdKeyCode As Int32) As String
		Dim i As Integer
		Dim curChar As String
		If Len(inVal) <> 5 Then Return "Field must be 5 characters" 'Each field must be 5 characters.
		For i = 1 To 5
			curChar = Mid(inVal, i, 1)
			If InStr(OffsetChars, curChar) = 0 Then Return "Field must contain chars A-Z or 0-9." 'Only valid characters allowed.
		Next
		Return ""
	End Function
	Private Function CheckPermField5(ByVal inVal As String, ByVal ProdKeyCode As Int32) As String
		CheckPermField5 = ChkFld(Mid(inVal, 1, 5), ProdKeyCode, Mid(inVal, 21, 1)) 'Ps 1-5.
		If CheckPermField5 <> "" Then Exit Function
		CheckPermField5 = ChkFld(Mid(inVal, 6, 5), ProdKeyCode, Mid(inVal, 22, 1)) 'Ps 6-10.
		If CheckPermField5 <> "" Then Exit Function
		CheckPermField5 = ChkFld(Mid(inVal, 11, 5), ProdKeyCode, Mid(inVal, 23, 1)) 'Ps 11-15.
		If CheckPermField5 <> "" Then Exit Function
		CheckPermField5 = ChkFld(Mid(inVal, 16, 5), ProdKeyCode, Mid(inVal, 24, 1)) 'Ps 16-20.
		If CheckPermField5 <> "" Then Exit Function
	End Function

	''' <summary>
	''' Sums each character's 1-based OffsetChars position times ProdKeyCode and takes the sum mod
	''' 35. The check character's position minus 1 must equal that value; for example, a sum of 40
	''' gives 5, which calls for the 6th character.
	''' </summary>
	Private Function ChkFld(ByVal inVal As String, ByVal ProdKeyCode As Int32, ByVal inChar As String) As String
		Dim i As Int32
		Dim ch As Integer
		Dim SumVal As Integer
		Dim CalcVal As Integer

		For i = 1 To 5
			ch = InStr(OffsetChars, Mid(inVal, i, 1))
			If ch = 0 Then Return "Key is not valid."
			SumVal += ch * ProdKeyCode
		Next

		CalcVal = SumVal Mod Len(OffsetChars)
		ch = InStr(OffsetChars, inChar)
		' Turns the 1-based position into a 0 to 34 residue. An unknown check character gives -1,
		' which never matches.
		ch -= 1

		If CalcVal <> ch Then Return "Key is not valid."
		Return ""
	End Function
	''' <summary>
	''' Decodes with the same PWD04 and TransDate steps used to encode, then parses the result as
	''' month/day/year with CDate, which follows the current culture. A wrong length or a non-hex
	''' character fails before decoding.
	''' </summary>
	Public Function ChkExpDate(ByVal inTempPW As String, ByRef OutDate As Date) As String
		Dim bProd() As Byte
		Dim bSer() As Byte
		Dim bRes() As Byte
		Dim Prod As String
		Dim TD As String
		Dim i As Int32
		Prod = "12345678"
		If Len(inTempPW) <> 12 Then
			OutDate = Date.MinValue
			Return "The date has expired"
		End If
		For i = 1 To 12
			If InStr("1234567890ABCDEF", Mid(inTempPW, i, 1)) = 0 Then
				OutDate = Date.MinValue
				Return "The date has expired"
			End If
		Next
		bProd = System.Text.Encoding.ASCII.GetBytes(Prod)
		' Four zero hex digits pad the 12 digits to the 8 bytes that PWD04 walks over.
		bSer = DetUtil.FromHex(inTempPW & "0000")
		bRes = PWD04(bProd, bSer)
		TD = TransDate(System.Text.Encoding.ASCII.GetString(bRes))
		Try
			OutDate = CDate(Mid(TD, 3, 2) & "/" & Mid(TD, 5, 2) & "/" & Mid(TD, 1, 2))
		Catch ex As Exception
			TD = ex.Message
			OutDate = Date.MinValue
			Return "The date has expired"
		End Try
		' An expiry of today still passes; only dates before today fail.
		If OutDate < Date.Today Then Return "The date has expired"
		Return ""
	End Function

	''' <summary>
	''' Pass False while scanning to lock inputs and enable Cancel, and True to reverse this.
	''' </summary>
	Public Sub SetCtrlEnabled(ByVal inVal As Boolean)
		With frmForm1
			.btnGo.Enabled = inVal
			.txtRootDir.Enabled = inVal
			.btnBrzRootDir.Enabled = inVal
			.btnCancel.Enabled = Not inVal
			.lnkLegend.Enabled = inVal
			.txtMaxLargeFiles.Enabled = inVal
			.mnuFile.Enabled = inVal
			.mnuFileLoad.Enabled = inVal
			.mnuFileSave.Enabled = inVal
			.mnuFileSettings.Enabled = inVal
			.mnuHelp.Enabled = inVal
		End With
	End Sub
	''' <summary>
	''' Stored in each TreeNode's Tag. SubFileSize covers files directly in the folder, SubDirSize
	''' is the sum of the children's SubTotSize, NumSkip counts this folder, and SubSkip counts its
	''' descendants.
	''' </summary>
	Public Structure NodeData
		Dim Name As String
		Dim NumFiles As Int64
		Dim NumSubDirs As Int64
		Dim SubFileSize As Int64
		Dim SubDirSize As Int64
		Dim SubTotSize As Int64
		Dim NumSkipFiles As Int64
		Dim NumSkipDirs As Int64
		Dim SubSkipFiles As Int64
		Dim SubSkipDirs As Int64
		Dim SizeErr As Boolean
	End Structure
	Public Structure LargeFileRec
		Dim FileName As String
		Dim DirName As String
		Dim Size As Int64
	End Structure
	''' <summary>
	''' The default value (all False and 0) means the check failed.
	''' </summary>
	Public Structure PWRec
		Dim PWOK As Boolean
		Dim SendWarn As Boolean
		Dim NumDays As Integer
	End Structure
	Public Class myReverserClass
		Implements IComparer

		' Calls CaseInsensitiveComparer.Compare with the parameters reversed.
		Public Function Compare(ByVal x As [Object], ByVal y As [Object]) As Int32 Implements IComparer.Compare
			Return New CaseInsensitiveComparer().Compare(y, x)
		End Function
	End Class 'myReverserClass
End Module
