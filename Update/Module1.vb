Imports Microsoft.Win32
Imports System.IO

''' <summary>
''' Installer custom action. When a release is removed for an upgrade, it saves the settings to a
''' temp file. On install it restores them, or falls back to defaults, and writes Settings.inf.
''' </summary>
Module Module1
    Private DftRootDir As String                        ' Default root directory (drive root)
    Private DftMaxLargeFiles As Int32 = 100             ' Default max large files
    Private DftProductKey As String = ""                ' Default product key (empty)
    Private DftTempPW As String = "<temp-password>"     ' Default temp pw (in ASCII, Vista compatible)
    Private ExpectedArgsIn As Int32 = 10                ' #args expected in, including pgm name
    ''' <summary>
    ''' 9 is the highest index Main expects, since UBound counts from zero.
    ''' </summary>
    Private ExpectedArgs As Int32 = ExpectedArgsIn - 1  ' #normal nonpgm name args expected (Subtract 1 for pgm name arg)
    Private DetUtil As New DiskDetUtil.DiskDetUtil      ' Disk utility object

    Private UpdType As String                           '(Install | Uninstall) (I | U)
    Private OldRel As String                            ' Rel currently installed on the system (if any)
    Private NewRel As String                            ' Rel being installed if 'I'
    Private ProductName As String                       ' Name of product being installed/uninst'd
    Private Manufacturer As String                      ' Company making the product
    Private WindowsVolume As String                     ' Path to folder the OS is in
    Private ProductState As String                      ' (Ignore | Reserved | Reserved | Reserved | Defaults)
    Private TargetDir As String                         ' Target directory for install/uninstall
    Private UpgradingProdCode As String                 ' ProdCode of old release
    Private ReinstallCode As String                     ' Reinstall Code ("all" if reinstalling)
    Private IsInstalledCode As String                   ' IsInstalled Code ("all" if new install)
    Private DataDir As String                           ' Data directory name (EDSData | QUAVABEXData)
    Private verOldRel As DiskDetUtil.QUAVABEXVersion         ' Version of installed rel
    Private verNewRel As DiskDetUtil.QUAVABEXVersion         ' Version of the rel being installed
    Private verSetFileRel As DiskDetUtil.QUAVABEXVersion     ' Version from the setfile
    Private TStr As String                              ' Temp string
    Private strArgErrMsg As String                      ' Arg error message
    Private OutDta As String                            ' String representaion of output data
    Private ODtaLen As Int32                            ' Length of the data being output
    Private ODtaPos As Int32                            ' Position in OutData of the data to put in Val
    Private EDtaLen As Int32                            '  Expected data length per OBuff
    Private KeyCount As Int32                           ' #keys and vals written
    Private OBuff() As Byte                             ' Output Byte buffer
    Private fsRBA As Int64                              ' File stream relative byte address
    ''' <summary>
    ''' Width of the length prefix written before each temp-file field.
    ''' </summary>
    Private Const FieldLen As Int32 = 5                 ' All field lengths are 5 chars
    Private FullDataPath As String                      ' Fully qualified data directory name & partial path
    Private TempDir As String                           ' Temp work directory
    Private TempFile As String                          ' Temp work file
    Private fs As System.IO.FileStream                  ' File stream
    Public SetRootDir As String                         ' Directory where OS is expected to be (working OS)
    Public SetMaxLargeFiles As Int32                    ' Max large files allowed
    Public SetProductKey As String                      ' Registered product key
    Public SetTempPW As String                          ' Temp product work file password
    Public SetPiePalette As String                      ' Pie Palette colors (from setfile record)
    Public SetLegend As String                          ' Image Tbl (Formatted in setfile (see diskdetbas cls)
    Public strPiePalette() As String                    ' Pie Palette colors (string version)
    Public PiePalette() As System.Drawing.SolidBrush    ' Pie wedge colors (color version)
    Public ImgArr() As DiskDetUtil.LegImgRec
#Region "Installer Custom Action Entry Point: Update"
    ' ----------------------------------------------------------------------------
    '       Purpose:  Install/uninstall product components (app, key, work file)
    '
    '     Arguments:  args(0) = Update type (I for Install, U for uninstall)
    '                 args(1) = Release being installed/uninstalled
    '                 args(2) = Product name (from the msi properties tab)
    '                 args(3) = Manufacturer or company name (from the props tab)
    '                 args(4) = Windows volume (from winnt variable prop)
    '                 args(5) = Product directory (from ProductDirectory prop)
    '                 args(6) = Product State (from the logic tresgeo table)
    '                 args(7) = prodcode of succeeding release being involked
    '                 args(8) = prodcode of reinstall release (else empty str)
    '                 args(9) = prodcode of isinstalled release (else empty str)
    '
    '       Returns:  Error number:
    '                 0 = Update succeeded (name var block returned in session)
    '                 1 = Update failed
    '
    '   Called from:  Thisassembly.custom action in the ProcessUpdates method
    '                 called from the InstallFinalize event 
    ' ----------------------------------------------------------------------------
    Public Function Main(ByVal CmdArgs() As String) As Int32   ' Command line args
        ' ------------------------------------------------------------------------
        '   Validate Update argument (index: 0 - 9)
        ' ------------------------------------------------------------------------
        Dim ArgCnt As Int32 = UBound(CmdArgs)                  ' Highest ndx of args
        ' ArgCnt is the highest index, so 9 means ten arguments. With fewer, an empty array
        ' returns 0 and nothing is done, and an install is cancelled with 1. An uninstall carries
        ' on only if index 7 (UpgradingProdCode) is present, since ProdUninstall needs it to
        ' choose between clearing and saving.
        If ArgCnt < ExpectedArgs Then                          ' Must be at Minimum
            strArgErrMsg = "Error: Expected number of arguments not passsed " _
                            & "to update procedure:" & CStr(ArgCnt)
            If ArgCnt = -1 Then                                ' No args
                MessageBox.Show(strArgErrMsg & vbCrLf & "Process will continue", _
                                "QUAVABEX Programming error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                Return 0
            ElseIf UCase(Trim(CmdArgs(0))) = "I" Then          ' Not enough args
                MessageBox.Show(strArgErrMsg & vbCrLf & _
                                "The install/update will cancel.", _
                                "QUAVABEX Programming error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                Return 1
            Else
                MessageBox.Show(strArgErrMsg & vbCrLf & _
                                "The uninstall will continue.", _
                                "QUAVABEX Programming error", MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                ' With eight or nine arguments the uninstall falls through, and the missing
                ' trailing values stay Nothing.
                If ArgCnt < 7 Then
                    Return 0
                End If
            End If
        End If
        If ArgCnt > -1 Then                                ' Any args given
            UpdType = CmdArgs(0)                           ' U or I
        End If
        ' ------------------------------------------------------------------------
        '   Pass args in 'informally' to match the custom action arguments 
        '   format (index 1 - 9)
        ' ------------------------------------------------------------------------
        If ArgCnt > 0 Then                                  ' At least two args
            NewRel = CmdArgs(1)                             ' Release num
            verNewRel = New DiskDetUtil.QUAVABEXVersion(NewRel)
        End If
        If ArgCnt > 1 Then                                  ' At least 3 args
            ProductName = CmdArgs(2)                        ' Name of product

            '   Set the DataDir for this install
            '   Setup Data dirname for installed product
            If Mid$(ProductName, 1, 3) = "EDS" Then
                DataDir = "EDSData"
            Else
                DataDir = "QUAVABEXData"
            End If
        End If
        If ArgCnt > 2 Then                              ' At least 4 args
            Manufacturer = CmdArgs(3)                   ' Company name
        End If
        If ArgCnt > 3 Then                              ' At least 5 args
            WindowsVolume = CmdArgs(4)                  ' e.g "C:\WinNT\"
            ' Drops the first and last character: a quoted "C:\WinNT\" (11 characters) becomes
            ' C:\WinNT\ (9). The value must be at least two characters long or Mid$ raises an
            ' exception. The trailing backslash must survive because "Temp" is appended directly.
            WindowsVolume = Mid$(WindowsVolume, 2, WindowsVolume.Length - 2)
        End If
        If ArgCnt > 4 Then                              ' At least 6 args
            TargetDir = CmdArgs(5)                      ' Product install folder
            ' Same stripping as WindowsVolume. At least one character must remain, or the Mid$
            ' below starts at position 0 and raises an exception.
            TargetDir = Mid$(TargetDir, 2, TargetDir.Length - 2)
            ' File names such as Settings.inf are appended to TargetDir directly, so it must end
            ' in a backslash.
            If Mid$(TargetDir, TargetDir.Length, 1) <> "\" Then
                TargetDir = TargetDir & "\"
            End If
        End If
        If ArgCnt > 5 Then                              ' At least 7 args
            ProductState = CmdArgs(6)                   ' e.g False/False/True/True/True
        End If
        If ArgCnt > 6 Then
            UpgradingProdCode = CmdArgs(7)              ' ProdCode of old rel
        End If
        If ArgCnt > 7 Then
            ReinstallCode = CmdArgs(8)                  ' All if Reinstall
        End If
        If ArgCnt > 8 Then
            IsInstalledCode = CmdArgs(9)                ' empty if new install
        End If
        '   Setup root dir
        DftRootDir = Environment.GetEnvironmentVariable("SystemDrive") & "\"
        ' ---------------------------------------------------------------------------
        '   Setup temp save specs
        ' ---------------------------------------------------------------------------
        TempDir = WindowsVolume & "Temp"                        ' Temp dir path
        ' Install and uninstall build the same name. The release being removed and the one being
        ' installed must pass the same Manufacturer and ProductName for the saved settings to be
        ' found. With WindowsVolume C:\WinNT\ the folder is C:\WinNT\Temp.
        TempFile = TempDir & "\" & Manufacturer & " " & _
                    ProductName & ".txt"                        ' Name file
        ' ---------------------------------------------------------------------------
        '   Call the appropriate install/uninstall path
        ' ---------------------------------------------------------------------------
        Dim ErrCode As Int32                                    ' Handle New = 0
        ' Matched exactly as passed, without the trimming and upper-casing used in the argument
        ' check. Any other value, including "i", shows the message and returns 0, so setup
        ' continues.
        Select Case UpdType
            Case "I"                                            ' Install
                ErrCode = ProdInstall()
            Case "U"                                            ' Uninstall
                ErrCode = ProdUninstall()
            Case Else
                MessageBox.Show("Error: Invalid option:" & UpdType, _
                                 "QUAVABEX Programming error", MessageBoxButtons.OK, _
                                 MessageBoxIcon.Error)
                ' Error code remains at 0
        End Select
        Return ErrCode                                          ' bye bye
    End Function
#End Region '============================================== END OF MAIN =============
#Region "Install Support"
    ' -------------------------------------------------------------------------
    '       Purpose:  Support Product installation
    '
    '         Calls:  ReadSetFile - Read the settings file
    '                 ProdInstNew - Clear user data
    '                 ProdInstUpd - Inspect what's there, rewrite as necessary
    '                 ProdInstRepair - Inspect whats there, rewrite as necessary
    '                 WriteSetFile - Write the settings file
    ' -------------------------------------------------------------------------
    Private Function ProdInstall() As Int32                 ' Update Err num
        ' -------------------------------------------------------------------------
        '   Setup default product values and get current prod setup and work data
        ' -------------------------------------------------------------------------
        Dim RegAccessKey As RegistryKey = Registry.LocalMachine     ' Local machine key
        '-- Get registry data
        '   Get old rel (if any)
        '       Value ProdCode from the msi is add if installed immed after 
        '       reading this value if no files fetched yet. If reinstalling 
        '       through bdsretail.msi, bdseds.msi will include value ReinstallCode 
        '       with an empty value. This code is o.k through 1.2. From 1.3 
        '       on QUAVABEX will use an IsInstalled code property to package 
        '       a for_repair value.
        '
        If IsInstalledCode <> "" Then           ' Installing/upgrading
            ' ReadSetFile reports only a failure to open the file. A malformed line ends its read
            ' without an error, so OldRel comes from whatever ProductRel line was read before it.
            Dim ErrDesc As String = ReadSetFile()
            If ErrDesc <> "" Then               ' No file, or error reading it
                OldRel = ""                     ' New install, so nuke OldRel
            Else                                ' File read, no error/all items
                verOldRel = New DiskDetUtil.QUAVABEXVersion(verSetFileRel.DotDec)
                OldRel = verOldRel.DotDec       ' Par/child of current instal 
            End If
        Else                                    ' Reinstalling
            ' Dont delete the temp file, prob by accident, just warn user
            If Directory.Exists(TempDir) AndAlso File.Exists(TempFile) Then
                Dim bdtCre As DateTime = File.GetCreationTime(TempFile)
                ' Only a temp file created within the last day is used. One created at 10:00 is
                ' accepted until 10:00 the next day. An older file is ignored, OldRel stays unset,
                ' and the new-install path deletes Settings.inf.
                If bdtCre.AddDays(1) >= Date.Now Then
                    Try
                        ' The stream stays in fs so InspectInst can keep reading from it. It is
                        ' closed only after the settings file has been written.
                        fs = File.Open(TempFile, FileMode.Open, _
                                        FileAccess.Read, FileShare.Read)
                    Catch Ex As Exception
                        MessageBox.Show("Error opening temp file:" & Ex.Message _
                                        & vbCrLf & _
                                        "Install will continue, " & _
                                        "data settings will be lost.", _
                                        "QUAVABEX Programming Warning", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Warning)
                        ' On an open failure OldRel keeps its unset value, so the new-install path
                        ' below resets everything to defaults.
                        GoTo ReadDirectRegSettings      ' Skip to regsettings
                    End Try
                    ' GetInValDisk seeks to fsRBA on every read, so it must be 0 for the first
                    ' field.
                    fsRBA = 0                           ' Set to read top of file
                    Dim ErrMsg As String                ' Error message
                    ' The release is always the first field of the temp file. The fields after it
                    ' are left for InspectInst.
                    ErrMsg = GetInValDisk(OldRel, 0)    ' Get cur prodversion
                    If ErrMsg <> "" Then                ' Error/EOF. OldRel is nuked
                        OldRel = ""
                        MessageBox.Show("Error processing temp file:" & ErrMsg & _
                                        vbCrLf & _
                                        "Install will continue, " & _
                                        "data settings will be lost.", _
                                        "QUAVABEX Programming Warning", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Warning)
                    Else                                ' Create verOld record
                        verOldRel = New DiskDetUtil.QUAVABEXVersion(OldRel)
                    End If
                End If
            End If
ReadDirectRegSettings:
        End If
        '-- Update reg as required, preserving existing data values
        Dim ErrCode As Int32                  ' New = 0 error code (=> no err)
        ' An OldRel that was never assigned is Nothing, which VB compares equal to "". A missing,
        ' stale or unreadable temp file therefore lands here as well.
        If OldRel = "" Then                   ' No prev version of app installed
            ErrCode = ProdInstNew()           ' Eliminate possible old data
        ElseIf IsInstalledCode <> "" Then     ' Reinstalling a previous version
            ErrCode = ProdInstRepair()        ' Don't do 'upd's that alter data
        Else                                  ' Installing a different version
            ' Reached only on the temp-file branch. fs is still open there, and fsRBA is just past
            ' the release field, so InspectInst continues with the second field.
            ErrCode = ProdInstUpd()           ' Rebuild reg if reqd    
        End If
        '-- Write to the settings file
        Dim EMsg As String                    ' Error message
        EMsg = WriteSetFile()                 ' Write the file
        If EMsg <> "" Then
            MessageBox.Show("Error writing new Settings file : " & EMsg _
                                & ". Setup will continue.", _
                                "QUAVABEX Programming warning", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
        End If
        '-- Delete the temp file, if it exists... it should not
        If Not fs Is Nothing Then                       ' Close file if active
            Try
                fs.Close()
            Catch Ex As Exception
            End Try
        End If
        ' Removing the file means saved settings are carried over at most once. Errors are
        ' swallowed and the install still goes on.
        If File.Exists(TempFile) Then                   ' ... delete it
            Try
                File.Delete(TempFile)
            Catch Ex As Exception
            End Try
        End If
        ' Every install path yields 0, and ProdInstUpd has no Return, so it gives the Int32
        ' default. Problems found after the argument check never cancel the setup.
        Return ErrCode
    End Function
#End Region
#Region "Inspect Inst Custom Reg items and create if necessary"
    ' ------------------------------------------------------------------------
    '       Purpose:  Inspect installation, validate all custom keys, 
    '                 create as necessary
    '   Called from:  ProdInstUpd (uninst has to ignore invalid settings)
    '         Calls:  GetInValDisk - Read saved data from the temp file
    '                 InspectSetPiePalette, InspectSetLegend - validate
    ' ------------------------------------------------------------------------
    Private Function InspectInst() As Boolean           ' True if all items o.k.
        Dim ErrMsg As String                            ' Error description
        Dim AllOK As Boolean = True                     ' Flag is true if all items o.k.
        Dim TLen As Int32                               ' Tested field lenghts
        ' -------------------------------------------------------------------------
        '   Setup current SetRootDir
        ' -------------------------------------------------------------------------
        AllOK = True
        ' Each call starts where the previous one ended, in the order ProdUnInstUpdate wrote the
        ' fields. TLen is overwritten each time and not checked.
        ErrMsg = GetInValDisk(SetRootDir, TLen)         ' Get path to windows OS
        If ErrMsg <> "" Then                            ' Did not get root dir
            SetRootDir = DftRootDir                     ' Use default
            AllOK = False                               ' Bad data (will repair)
        Else
            ' A zero-length field arrives as an empty string with no error, so blank is tested
            ' separately.
            If SetRootDir = "" Then                     ' Blank not allowd field
                SetRootDir = DftRootDir
                AllOK = False
            End If
        End If
        ' -------------------------------------------------------------------------
        '   Setup MaxLargeFiles
        ' -------------------------------------------------------------------------
        Dim MLF As String                               ' Max large file string
        ErrMsg = GetInValDisk(MLF, TLen)                ' Max large files value
        If ErrMsg <> "" Then                            ' Did not get max large
            SetMaxLargeFiles = DftMaxLargeFiles         ' Use default
            AllOK = False
        Else                                            ' Got MLF, check setup
            ErrMsg = DetUtil.CheckDigits(MLF)           ' Must be all digits
            If ErrMsg <> "" Then
                SetMaxLargeFiles = DftMaxLargeFiles     ' Use default
                AllOK = False
            Else                                        ' Is of proper constituients
                SetMaxLargeFiles = CInt(MLF)
            End If
        End If
        ' -------------------------------------------------------------------------
        '   Item: ProductKey (Set for demos but kept for expansion)
        ' -------------------------------------------------------------------------
        ErrMsg = GetInValDisk(SetProductKey, TLen)
        ' ProductKey and TempPW are taken as read. Only a read failure brings in the default.
        If ErrMsg <> "" Then                        ' ProductKey "" on expansion
            SetProductKey = DftProductKey           ' Use default (currently empty)
            AllOK = False
        End If
        ' --------------------------------------------------------------------------
        '   Item: TempPW
        ' --------------------------------------------------------------------------
        ErrMsg = GetInValDisk(SetTempPW, TLen)          ' Get temp file pw
        If ErrMsg <> "" Then                            ' Any error, use default
            SetTempPW = DftTempPW
            AllOK = False
        End If
        ' --------------------------------------------------------------------------
        '   Item: PiePalette 
        ' --------------------------------------------------------------------------
        ErrMsg = GetInValDisk(SetPiePalette, TLen)          ' Pie palette string
        ' InspectSetPiePalette also rebuilds PiePalette as it parses. On failure
        ' BldDftSetPiePalette replaces both PiePalette and SetPiePalette.
        If ErrMsg = "" Then                                 ' Got a string
            ErrMsg = InspectSetPiePalette(SetPiePalette)    ' Parse & validate
        End If
        If ErrMsg <> "" Then                                ' Any error, use default
            BldDftSetPiePalette()                           ' Bld default string
            AllOK = False                                   ' Flag for repair
        End If
        ' --------------------------------------------------------------------------
        '   Item: Legend
        ' --------------------------------------------------------------------------
        ErrMsg = GetInValDisk(SetLegend, TLen)              ' Get Legend record
        If ErrMsg = "" Then                                 ' Got a string
            ErrMsg = InspectSetLegend(SetLegend)            ' Parse & validate
        End If
        If ErrMsg <> "" Then                                ' Any error, use default
            BldDftSetLegend()                               ' Bld default Legend string
            AllOK = False
        End If
        If Not AllOK Then                                   ' Previous val not o.k.
            MessageBox.Show("Some product settings were invalid. Default settings will be " _
                            & "used. Setup will continue.", _
                            "QUAVABEX Programming warning", MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
        End If
        ' ---------------------------------------------------------------------------
        '   Done, return status
        ' ---------------------------------------------------------------------------
        AllOK = True                                 ' OVERRIDE TO TRUE FOR PRODUCT 2.4
        Return AllOK
    End Function
#End Region
#Region " Inspect the images array"
    ' ------------------------------------------------------------------------
    '       Purpose:  Inspect setLegend value, validate contents
    '
    '     Arguments:  inLegend - Image array as a comma delim string of items
    '
    '       Returns:  Err msg, or "" if all is well
    '
    '   Called from:  InspectInst, ProdInstRepair
    ' ------------------------------------------------------------------------
    Private Function InspectSetLegend(ByVal inLegend As String) As String
        Dim WorkStr As String                               ' Working string
        Dim ErrMsg As String                                ' Error description
        Dim strX As String                                  ' Temp work var
        Dim X As Int32                                      ' Index into image
        Dim NumRows As Int32                                ' Number of rows in array
        WorkStr = inLegend                                  ' WorkStr is a work value
        '   Get the number of rows
        Try
            ' Expected layout: the row count, then colour, size number and multiplier for each
            ' row, e.g. 2,Red,10,MB,Blue,1,GB. This is the layout BldDftSetLegend writes.
            DetUtil.ParseStr(WorkStr, strX, ",")            ' Dissect first field
            strX = DetUtil.TrimQuotes(strX)                 ' Chop quotes (if any)
            ErrMsg = DetUtil.CheckDigits(strX)              ' Catch error
            If ErrMsg <> "" Then                            ' Is error, str set num rows
                Return ErrMsg
            End If
        Catch Ex As Exception
            Return Ex.Message
        End Try
        NumRows = CInt(strX)                                ' Set numrows
        ' Only 1 to 5 rows are accepted. Tokens left over after the last row are not checked.
        If NumRows < 1 Or NumRows > 5 Then                  ' Invalid value
            Return "invalid num of rows"
        End If
        '   Dissect the input string record
        ReDim ImgArr(NumRows - 1)                           ' Redim the array
        For X = 0 To NumRows - 1                            ' Walk the list
            Try
                ' -------------------------------------------------------------------
                '   Dissect first color and validate
                ' -------------------------------------------------------------------
                DetUtil.ParseStr(WorkStr, strX, ",")        ' Dissect color name
                strX = DetUtil.TrimQuotes(strX)             ' Chop quotes (if any)
                ErrMsg = DetUtil.EditColor(strX)            ' Is name a valid color?
                If ErrMsg <> "" Then                        ' No
                    Return "Lvl " & CStr(X + 1) & ", " & ErrMsg ' bail
                End If
                ' --- Color is valid
                DetUtil.SubKnownColor(strX)                 ' Use nice color for known clrs
                ImgArr(X).ColorName = strX
                ' -------------------------------------------------------------------
                '   Dissect color size num and validate
                ' -------------------------------------------------------------------
                DetUtil.ParseStr(WorkStr, strX, ",")        ' Dissect color size num
                strX = DetUtil.TrimQuotes(strX)             ' Chop quotes (if any)
                ErrMsg = DetUtil.CheckDigits(strX)          ' Check all digits
                If ErrMsg <> "" Then
                    Return "Lvl " & CStr(X + 1) & ", Size number not digits"
                End If
                ' A digit string too long for CInt raises an overflow, which is caught below and
                ' reported with the row number.
                ImgArr(X).SizeNum = CInt(strX)
                ' -------------------------------------------------------------------
                '   Dissect color size mult and validate
                ' -------------------------------------------------------------------
                DetUtil.ParseStr(WorkStr, strX, ",")
                strX = DetUtil.TrimQuotes(strX)
                ' The multiplier is matched in any case and stored normalised: "bytes" in lower
                ' case, KB to TB in upper case.
                Select Case LCase(strX)
                    Case "bytes"
                        ImgArr(X).SizeMult = LCase(strX)
                    Case "kb", "mb", "gb", "tb"
                        ImgArr(X).SizeMult = UCase(strX)
                    Case Else
                        Return "Lvl " & CStr(X + 1) & ", Size multiplier invalid"
                End Select
            Catch Ex As Exception
                Return "Lvl " & CStr(X + 1) & ", Error:" & Ex.Message
            End Try
        Next
        Return ""                                           ' All is well
    End Function
#End Region
#Region " Inspect the Pie Palette string"
    ' ------------------------------------------------------------------------
    '       Purpose:  Inspect value, validate all contents
    '
    '     Arguments:  inPiePalette - pie palette string to check (retval unaltered)
    '
    '       Returns:  Err msg, or "" if all is well
    '
    '   Called from:  InspectInst, ProdInstRepair
    ' ------------------------------------------------------------------------
    Private Function InspectSetPiePalette(ByVal inPiePalette As String) As String
        Dim WorkStr As String                       ' Working string
        Dim ErrMsg As String                        ' Error description
        Dim strX As String                          ' Partial color string
        ' Reset so the palette is built only from this string. After an error PiePalette keeps the
        ' colours parsed so far.
        PiePalette = Nothing                        ' Reset the Pie palette
        ' ------------------------------------------------------------------------
        '   Create all the indiv color brushes
        ' ------------------------------------------------------------------------
        WorkStr = inPiePalette                      ' WorkStr is a work value
        ' The loop ends only when WorkStr is empty, so each ParseStr call must shorten it.
        Do While WorkStr <> ""                      ' Walk the tokens
            Try
                DetUtil.ParseStr(WorkStr, strX, ",")  ' Get a color
                strX = DetUtil.TrimQuotes(strX)     ' Chop quotes (if any)
                ErrMsg = DetUtil.EditColor(strX)    ' Check validity of string
                If ErrMsg <> "" Then                ' Bogus name
                    Return ErrMsg                   ' Return name as param
                End If
                DetUtil.SubKnownColor(strX)         ' Set "nice" name
                If PiePalette Is Nothing Then
                    ReDim PiePalette(0)
                Else
                    ReDim Preserve PiePalette(UBound(PiePalette) + 1)
                End If
                PiePalette(UBound(PiePalette)) = New System.Drawing.SolidBrush _
                                                    (DetUtil.GetColor(strX))
            Catch Ex As Exception                   ' Carp error
                Return Ex.Message
            End Try
        Loop
        ' --- Set appropriate return value
        If PiePalette Is Nothing OrElse PiePalette.Length < DetUtil.DftPiePalette.Length Then ' Is at least the default
            Return "Too short."
        End If
        Return ""                                   ' All is well
    End Function
#End Region
#Region "Make Default Images, Format Settings Record for Images"
    ' ----------------------------------------------------------------
    '       Purpose:  Build default images string (settings file input)
    '
    '     Arguments:  None
    '
    '       Returns:  None
    '                 but SetLegend contains a string setting that can
    '                 Be written to the settings file.
    '
    '   Called from: Install
    '         Calls: DftImgTbl() Methods (color and Length constituent)
    ' ----------------------------------------------------------------
    Private Function BldDftSetLegend()
        ImgArr = DetUtil.BldDftImgTbl()                     ' Bld the img array
        Dim X As Int32                                      ' Walk the array
        Dim strLength As String                             ' Prepare for BldQts
        strLength = CStr(ImgArr.Length)                     ' StructLen->Str
        ' The row count comes first, then three fields per row, matching what InspectSetLegend
        ' parses. Three rows give ten fields.
        SetLegend = DetUtil.BldQuotes(strLength, True)      ' Set legend length
        For X = LBound(ImgArr) To UBound(ImgArr)
            SetLegend = SetLegend & "," & _
                    DetUtil.BldQuotes(ImgArr(X).ColorName, True)
            SetLegend = SetLegend & "," & _
                    DetUtil.BldQuotes(CStr(ImgArr(X).SizeNum), True)
            SetLegend = SetLegend & "," & _
                    DetUtil.BldQuotes(ImgArr(X).SizeMult, True)
        Next
    End Function
#End Region
#Region "Build default Pie Palette string"
    ' --------------------------------------------------------------------------
    '       Purpose:  Build dft pie palette string as needed
    '
    '     Arguments:  none
    '
    '       Returns:  PiePalette set to Dft string
    '
    '   Called from:  InspectInst
    '         Calls:  BldDftPiePalette - Convert brushes to clrs to string format
    '                 BldQuotes - Format string for file write
    ' --------------------------------------------------------------------------
    Private Sub BldDftSetPiePalette()
        BldDftPiePalette()                          ' Setup strDftPiePalette
        SetPiePalette = ""                          ' Init str
        Dim X As Int32                              ' Loop var
        For X = LBound(strPiePalette) To _
                    UBound(strPiePalette)
            ' A comma goes before every name but the first, so the string has no leading or
            ' trailing comma.
            If SetPiePalette <> "" Then
                SetPiePalette = SetPiePalette & ","
            End If
            SetPiePalette = SetPiePalette & _
                                DetUtil.BldQuotes _
                                    (strPiePalette(X), True)
        Next
    End Sub
#End Region
#Region " Create a default pie palette"
    ' ----------------------------------------------------------------
    '       Purpose:  Create dft PiePalette
    '
    '     Arguments:  None
    '
    '       Returns:  None
    '                 But strPiePalette initialized
    '
    '   Called from:  BldDftSetPiePalette
    '         Calls:  DetUtil.DftPiePalette (initialize brush reps) 
    ' ----------------------------------------------------------------
    Private Sub BldDftPiePalette()
        Dim ColorConvert As ColorConverter = New ColorConverter
        PiePalette = DetUtil.DftPiePalette
        ' strPiePalette is sized from the palette, so both arrays stay index-aligned for
        ' BldDftSetPiePalette.
        ReDim strPiePalette(UBound(PiePalette))
        Dim X As Int32
        For X = LBound(strPiePalette) To UBound(strPiePalette)
            strPiePalette(X) = ColorConvert.ConvertToString _
                                        (PiePalette(X).Color)
        Next
    End Sub
#End Region
#Region "Install New Release"
    ' -------------------------------------------------------------------
    '       Purpose:  Install current product for which there is currently 
    '                 no older reg records for this product
    '
    '     Arguments: None
    '
    '       Returns: None
    '
    Private Function ProdInstNew() As Int32             ' Update Err num
        ' ---------------------------------------------------------------
        '   Flush out any data that might be lying around from previous
        '   installations or uninstalls with kept data.
        ' ---------------------------------------------------------------
        ClearUserData()
        ' -------------------------------------------------------------------------
        '   Setup default values for all keys in the registry
        ' -------------------------------------------------------------------------
        Dim ErrCode As Int32                                ' Reg write error code
        ' The result is not passed on, and this function always returns 0.
        ErrCode = WriteNewRegKeys(False)                    ' Write regkeys
        ' These defaults are held in memory only. WriteSetFile in ProdInstall writes them out.
        SetRootDir = DftRootDir                             ' \ is the default
        SetMaxLargeFiles = DftMaxLargeFiles
        SetProductKey = DftProductKey
        SetTempPW = DftTempPW
        BldDftSetPiePalette()
        BldDftSetLegend()
        Return 0
    End Function
#End Region
#Region "Install Update Release"
    ' -------------------------------------------------------------------
    '       Purpose:  Install a different release over an existing one,
    '                 keeping the saved data values
    '
    '       Returns: 0
    '
    '         Calls: InspectInst - Read and validate the saved data
    ' -------------------------------------------------------------------
    Private Function ProdInstUpd() As Int32             ' Update Err num
        ' InspectInst has already loaded the temp-file values into the Set* fields, and it always
        ' returns True. There is no Return, so this yields 0.
        If Not InspectInst() Then                       ' Defaults were used
        Else                                            ' Saved data o.k.
            If verOldRel.Block8 < "02000000" Then       ' Old rel before 2.0
            End If
        End If
    End Function
#End Region
#Region "Repair Release"
    ' -------------------------------------------------------------------
    '       Purpose:  Reinstall the same release, validate the settings
    '                 read from the settings file, default as necessary
    '
    '       Returns: 0
    ' -------------------------------------------------------------------
    Private Function ProdInstRepair() As Int32          ' Update Err num
        Dim AllOK As Boolean = True                     ' True if all items o.k.
        ' A RootDir line missing from Settings.inf leaves SetRootDir Nothing. Nothing also
        ' compares equal to "", so it gets the default.
        If SetRootDir = "" Then                         ' Blank not allowd field
            SetRootDir = DftRootDir
            AllOK = False
        End If
        ' The Int32 is turned back into text so the same digit check used for the temp file
        ' applies.
        Dim ErrMsg As String = DetUtil.CheckDigits(CStr(SetMaxLargeFiles))
        If ErrMsg <> "" Then                            ' Not all digits
            SetMaxLargeFiles = DftMaxLargeFiles         ' Use default
            AllOK = False
        End If
        ' A missing PiePalette line leaves the string Nothing. That parses as no colours and is
        ' rejected as too short.
        ErrMsg = InspectSetPiePalette(SetPiePalette)    ' Parse & validate
        If ErrMsg <> "" Then                            ' Any error, use default
            BldDftSetPiePalette()
            AllOK = False
        End If
        ErrMsg = InspectSetLegend(SetLegend)            ' Parse & validate
        If ErrMsg <> "" Then                            ' Any error, use default
            BldDftSetLegend()
            AllOK = False
        End If
        ' Always 0. Corrected values reach disk through WriteSetFile in ProdInstall.
        Return 0
    End Function
#End Region
#Region "Write Windows registry keys created for EDS application"
    ' -------------------------------------------------------------------
    '       Purpose:  Write the product's registry keys
    '
    '     Arguments:  SkipIfExists - if true, skip keys that already exist
    '
    '       Returns:  0 for successful completion, 1 for unsuccessful completion
    '
    Private Function WriteNewRegKeys(ByVal SkipIfExists As Boolean) As Int32
        Dim ErrVal As String                                ' Err mesg from RegLoad
        If ErrVal <> "" Then
            MessageBox.Show("Error writing to registry: " & ErrVal _
                            & ". Update will stop.", _
                            "QUAVABEX Programming warning", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Return 1
        End If
        Return 0
    End Function
#End Region
#Region "Uninstall an Existing EDS Release"
    ' ------------------------------------------------------------------------
    '       Purpose:  Remove the product files for a release
    '
    '     Versions:  All
    '
    '   Called from: Main
    '         Calls: ProdUnInstClear - Delete the settings file
    '                ProdUnInstUpdate - Save the settings to the temp file
    ' ------------------------------------------------------------------------
    Private Function ProdUninstall() As Int32           ' Update Err num
        Dim RegAccessKey As RegistryKey = Registry.LocalMachine     ' Local machine key
        ' --- Delete any old work file
        Try
            ' An earlier work file is removed first, so a later reinstall within a day of its
            ' creation cannot pick up settings left by a previous run.
            If File.Exists(TempFile) Then
                File.Delete(TempFile)
            End If
        Catch Ex As Exception
            MessageBox.Show("Error deleting work file:" & Ex.Message _
                            & vbCrLf & _
                            "Setup will continue.", _
                            "QUAVABEX Programming Warning", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
        End Try
        ' --- Full uninstall clears user data, an upgrade saves it
        If UpgradingProdCode = "" Then
            ' With no succeeding release, Settings.inf is deleted. Otherwise an upgrade is
            ' removing this release, and the settings are saved to the temp file for the new one.
            Return ProdUnInstClear()
        Else
            Return ProdUnInstUpdate()
        End If
    End Function
    Private Function ProdUnInstClear() As Int32
            ' There is no Return, so the Int32 default 0 is returned.
            ClearUserData()
    End Function
    ' ------------------------------------------------------------------------
    '       Purpose:  Save the current settings to the temp work file so the
    '                 succeeding release can pick them up
    ' ------------------------------------------------------------------------
    Private Function ProdUnInstUpdate() As Int32
        Dim strRel As String                            ' Release string
        Dim OutStr As String                            ' Output record
        Dim ErrMsg As String                            ' Read error message
        ' --- Make sure the temp directory exists
        If Not Directory.Exists(TempDir) Then
            Try
                Directory.CreateDirectory(TempDir)
            Catch Ex As Exception
                MessageBox.Show("Error creating temp directory:" & Ex.Message _
                                & vbCrLf & _
                                "Uninstall will continue.", _
                                "QUAVABEX Programming Warning", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Warning)
                ' Every failure in this procedure only warns and returns 0, so the uninstall is
                ' never blocked.
                Return 0
            End Try
        End If
        ' --- Create the work file
        Try
            ' FileMode.Create truncates an existing file. FileShare.Read lets others read while it
            ' is open.
            fs = File.Open(TempFile, FileMode.Create, _
                            FileAccess.ReadWrite, FileShare.Read)
        Catch Ex As Exception
            MessageBox.Show("Error creating temp file:" & Ex.Message _
                            & vbCrLf & _
                            "Uninstall will continue.", _
                            "QUAVABEX Programming Warning", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Return 0
        End Try
        fsRBA = 0                                       ' Write at top of file
        ' --- Get the current settings
        ErrMsg = ReadSetFile()
        ' --- Build the output record
        OutStr = ""
        ' The seven fields are read back by position only, in exactly this order: the release by
        ' ProdInstall, the rest by InspectInst. Adding, removing or reordering a field here needs
        ' the same change in both readers.
        strRel = verSetFileRel.DotDec                   ' (1) Version in use
        DetUtil.AddFld(OutStr, strRel, FieldLen)
        DetUtil.AddFld(OutStr, SetRootDir, FieldLen)    ' (2) Root dir
        DetUtil.AddFld(OutStr, CStr(SetMaxLargeFiles), FieldLen) ' (3) Max large files
        DetUtil.AddFld(OutStr, SetProductKey, FieldLen) ' (4) Product key
        DetUtil.AddFld(OutStr, SetTempPW, FieldLen)     ' (5) Temp file PW
        DetUtil.AddFld(OutStr, SetPiePalette, FieldLen) ' (6) Pie palette colors
        DetUtil.AddFld(OutStr, SetLegend, FieldLen)     ' (7) Legend image array
        ' ASCII keeps one byte per character, so the character counts in the length prefixes match
        ' the byte counts GetInValDisk reads. Characters outside ASCII are written as '?' and come
        ' back changed.
        OBuff = System.Text.Encoding.ASCII.GetBytes(OutStr)
        ' --- Write it
        Try
            fs.Seek(fsRBA, SeekOrigin.Begin)
            fs.Write(OBuff, 0, OBuff.Length)
        Catch Ex As Exception
            MessageBox.Show("Error writing temp file:" & Ex.Message _
                            & vbCrLf & _
                            "Uninstall will continue.", _
                            "QUAVABEX Programming Warning", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Return 0
        End Try
        Try
            fs.Close()
        Catch Ex As Exception
            MessageBox.Show("Error closing temp file:" & Ex.Message _
                            & vbCrLf & _
                            "Uninstall will continue.", _
                            "QUAVABEX Programming Warning", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
            Return 0
        End Try
        Return 0
    End Function
    ' -------------------------------------------------------------------------
    '       Purpose:  Clear any user data from this install
    '
    '     Arguments:  None
    '
    '       Returns:  0
    '
    '   Called from:  ProdInstNew and ProdUnInstClear
    ' -------------------------------------------------------------------------
    Private Function ClearUserData() As Int32
        Dim AbsName As String
        AbsName = TargetDir & "Settings.inf"
            ' Errors are swallowed, so a Settings.inf that cannot be deleted stays in place
            ' without a warning.
            Try
                If File.Exists(AbsName) Then
                    File.Delete(AbsName)
                End If
            Catch Ex As Exception
            End Try
        Return 0
    End Function
#End Region
#Region " Create a new reg entry"
    ' ----------------------------------------------------------------
    '       Purpose:  Update the registry
    '
    '     Arguments:  inName: entry name
    '                 inVal: entry value
    '
    '       Returns:  error message
    ' ----------------------------------------------------------------
    Private Function CreateProdKey _
        (ByVal inName As String, ByVal inVal As String, _
            ByVal SkipIfExist As Boolean) As String

        Return ""
    End Function
#End Region
#Region "Get the Pie Palette from the saved string"
    ' ----------------------------------------------------------------
    '       Purpose:  Fetch the Pie Palette saved as a string & conv
    '                 to brush form.
    '
    '     Arguments:  none
    '
    '       Returns:  none
    '                 PiePalette set to array
    '
    '   Called from: ReadSetFile
    ' ----------------------------------------------------------------
    Public Sub GetPiePalette()
        PiePalette = Nothing
        strPiePalette = Nothing
        Dim WorkStr As String                           ' Copy of SetPiePalette
        Dim strTmp() As String                          ' String element itself
        Dim brTmp() As System.Drawing.SolidBrush        ' Corresp brush element
        Dim strColor As String                          ' A color element
        Dim ErrMsg As String                            ' Err mesgs from EditColor
        '   Walk the list of colors 
        WorkStr = SetPiePalette
        If WorkStr = "" Then                            ' No palette
            Exit Sub
        End If
        ' Nothing compares as "", so the loop stops once ParseStr has used up the string.
        Do While WorkStr > ""
            DetUtil.ParseStr(WorkStr, strColor, ",")
            Try
                strColor = DetUtil.TrimQuotes(strColor)
            Catch Ex As Exception
                ' Any bad colour leaves both PiePalette and strPiePalette Nothing, since they were
                ' cleared at the start.
                Exit Sub
            End Try
            ErrMsg = DetUtil.EditColor(strColor)
            If ErrMsg <> "" Then
                Exit Sub
            End If
            ' --- String color is o.k.
            If strTmp Is Nothing Then                       ' Empty array
                ReDim strTmp(0)                             ' Expand both 
                ReDim brTmp(0)                              ' string and brush array
            Else
                ' strTmp and brTmp always grow together, so brTmp's bound serves for both.
                ReDim Preserve strTmp(UBound(brTmp) + 1)    ' (fits _Tmp() both)
                ReDim Preserve brTmp(UBound(brTmp) + 1)     ' (fits _Tmp() both)
            End If
            strTmp(UBound(strTmp)) = strColor               ' String color
            brTmp(UBound(brTmp)) = New System.Drawing.SolidBrush _
                                        (DetUtil.GetColor(strColor))
            ' --- End of processing this color string            
        Loop
            '   Done, set the returns
        If brTmp.Length < DetUtil.DftPiePalette.Length Then
            Exit Sub                                ' Does not reset PiePalette...
        End If
        PiePalette = brTmp                          ' But otherwise it does
        strPiePalette = strTmp                      ' copy both arrays
    End Sub
#End Region
#Region "Settings.inf File Access Functions"
    ' -------------------------------------------------------------------------
    '       Purpose:  ReadSetFile
    '
    '     Arguments:  Reads settings file into the object or sets default
    '                 Values if file data invalid
    '
    '       Returns:  Error message from opening the file
    '
    '   Called from:  ProdInstall, ProdUnInstUpdate
    '         Calls:  GetLegend method in the DiskDetUtil class
    ' -------------------------------------------------------------------------
    Public Function ReadSetFile() As String            ' returns File2Array result

        Dim AbsName As String                          ' absolute path\name
        Dim LineNo As Int32                            ' count of record #s
        Dim LineVal As String                          ' Single line of text
        Dim EqualLoc As Int32                          ' Location of the =
        Dim SetName As String                          ' Name of setting
        Dim SetValue As String                         ' Value string
        Dim ErrMsg As String                           ' Resulting err message
        Dim LineErr As String                          ' Line format error
        Dim trd As System.IO.StreamReader              ' Text reader

        ' -----------------------------------------------------------------
        '   Open the file
        ' -----------------------------------------------------------------
        AbsName = TargetDir & "Settings.inf"
        Try
            trd = New System.IO.StreamReader(AbsName)
        Catch Ex As Exception
            ErrMsg = "Error opening file:" & Ex.Message
            GoTo EndRetForm
        End Try
        ' -----------------------------------------------------------------
        '   Read the record 
        ' -----------------------------------------------------------------
        Do While trd.Peek() <> -1
            LineVal = trd.ReadLine                      ' Read a line
            LineNo += 1                                 ' Inc line count
            If LineVal = "" Then
                Continue Do                             ' Allow blank lines
            End If
            EqualLoc = InStr(LineVal, "=")              ' Verify value is = delim
            ' The '=' must not be missing, first or last, so RootDir= or =C:\ stops the read.
            ' Lines read before it keep their values and later lines are ignored. The caller gets
            ' no error for this.
            Select Case EqualLoc
                Case 0, 1, LineVal.Length
                    LineErr = "Line must be in the format Setting=value"
                    Exit Do
                Case Else
            End Select
            ' --- If reach here, have a good line with value
            SetName = Mid$(LineVal, 1, EqualLoc - 1)    ' Set name is to left of =
            SetValue = Mid$(LineVal, EqualLoc + 1)      ' Value is to right
            SetValue = DetUtil.TrimQuotes(SetValue).Replace(Chr(34) & Chr(34), Chr(34)) ' Remove quote delim, undouble quotes
            SetName = LCase(DetUtil.TrimQuotes(SetName)) ' Also remove from name
            ' --- Now reassign the setfile values to members/sub/properties
            ' --- Works if data disrupted, all completely incorrect, etc.
            Select Case LCase(SetName)              ' Case ensen
                Case "rootdir"
                    SetRootDir = SetValue
                Case "maxlargefiles"
                    Try
                        ' A non-numeric value leaves SetMaxLargeFiles as it was.
                        SetMaxLargeFiles = CInt(SetValue)
                    Catch Ex As Exception
                    End Try
                Case "productkey"
                    SetProductKey = SetValue
                Case "temppw"
                    SetTempPW = SetValue
                Case "productrel"
                    Try
                        verSetFileRel = New DiskDetUtil.QUAVABEXVersion(SetValue)
                    Catch Ex As Exception
                    End Try
                Case "piepalette"
                    SetPiePalette = SetValue
                    ' GetPiePalette clears PiePalette when the string is invalid or shorter than
                    ' the default palette.
                    GetPiePalette()
                Case "legend"
                    SetLegend = SetValue
                    ImgArr = DetUtil.GetLegend(SetLegend)
            End Select
        Loop
        Try
            trd.Close()
        Catch Ex As Exception
        End Try
EndRetForm:
        ' ErrMsg is set only on an open failure. Otherwise it is Nothing, which callers comparing
        ' with "" treat as success.
        Return ErrMsg                               ' Done, return whatever happ
    End Function
#End Region
#Region "Write to the settings file"
    ' ---------------------------------------------------------------------------
    '       Purpose:  Write current data to the file, bad, missing, or invalid
    '                 data was all repaired by ReadSettings 
    '
    '     Arguments: None
    '
    '       Returns:  New settings file written if possible
    '
    '   Called from:  Multiple
    '         Calls:  WriteSetline (single line write)
    ' ---------------------------------------------------------------------------
    Public Function WriteSetFile() As String        ' any err message
        Dim ErrMsg As String                                ' Error message
        Dim SW As System.IO.StreamWriter                    ' File stream
        Dim AbsName As String
        AbsName = TargetDir & "Settings.inf"
            Try
                ' False overwrites the whole file, so only the seven lines below remain.
                SW = New System.IO.StreamWriter(AbsName, False)    ' Overwrite
            Catch Ex As Exception
                ErrMsg = "Error opening settings file:" & Ex.Message
                GoTo EndWSF
            End Try
            ' ProductRel is always the new release, never the one read from the old file. Line
            ' order does not matter here because ReadSetFile matches by name.
            WriteSetLine(SW, "ProductRel", verNewRel.DotDec)    ' Product rel
            WriteSetLine(SW, "RootDir", SetRootDir)             ' Root dir
            WriteSetLine(SW, "MaxLargeFiles", _
                          CStr(SetMaxLargeFiles))    ' Max large files
            WriteSetLine(SW, "ProductKey", SetProductKey)       ' Registered product key
            WriteSetLine(SW, "TempPW", SetTempPW)               ' Temp work PW
            WriteSetLine(SW, "PiePalette", SetPiePalette)       ' Pie Palette string
            WriteSetLine(SW, "Legend", SetLegend)               ' Legend image array file
            Try
                ' Close flushes the buffered lines. Until then they may not be on disk.
                SW.Close()
            Catch Ex As Exception
            End Try
EndWSF:
            Return ErrMsg
    End Function
#End Region
#Region "Write a single settings file line"
    ' ----------------------------------------------------------------
    '       Purpose:  Format the settings line, set quotes if necess,
    '                 and write it
    '
    '     Arguments:  ref inSW: the output stream
    '                 inSet: setting name
    '                 inVal: setting value
    '
    '       Returns:  Error message, or ""
    '
    '   Called from:  WriteSetFile
    ' ----------------------------------------------------------------
    Public Function WriteSetLine _
        (ByRef inSW As System.IO.StreamWriter, _
            ByVal inSet As String, ByVal inVal As String) As String
        Try
            ' BldQuotes on both parts pairs with TrimQuotes and the undoubling of quotes in ReadSetFile.
            inSW.WriteLine(DetUtil.BldQuotes(inSet, True) & _
                            "=" & _
                            DetUtil.BldQuotes(inVal, True))
        Catch Ex As Exception
            Return "Error writing settings file: " & Ex.Message
        End Try
        Return ""
    End Function
#End Region
#Region "Disk file support"
    ' ---------------------------------------------------------------
    '       Purpose:  Get a number of digits input section
    '
    '     Argument:  outVal - data returned
    '                OutValLen - Len of data
    '                Get int and length values
    '
    '       Return:  err if any blank otherwise
    '
    '       Calls:   Disk.read
    ' --------------------------------------------------------------
    Private Function GetInValDisk _
                    (ByRef outVal As String, _
                     ByRef outValLen As Int32) As String
        Dim TByt() As Byte                          ' Len Byte buffer
        Dim TLen As Int32                           ' Number of bytes read
        ReDim TByt(FieldLen - 1)                    ' # len chars
        ' ------------------------------------------------------------
        '   Read the length of the field
        ' ------------------------------------------------------------
        Try                                                 ' Read 5 bytes
            ' Every read seeks to fsRBA first, so fsRBA alone decides the position, whatever the
            ' stream did before.
            fs.Seek(fsRBA, IO.SeekOrigin.Begin)
            TLen = fs.Read(TByt, 0, FieldLen)
        Catch Ex As Exception
            Return Ex.Message
        End Try
        ' fsRBA advances by what was actually read, even on a short read. After any failure the
        ' next call starts partway through a record, and nothing realigns it.
        fsRBA += TLen                                   ' Inc byte address
        ' A short read means the record ended early. Callers treat it like any other error and
        ' fall back to defaults.
        If TLen <> FieldLen Then                        ' Must read 5 bytes
            Return "EOF"
        End If
        Try
            ' The first five bytes must be ASCII text that CInt accepts as a number, and that
            ' number is how many value bytes follow. For example "00003" followed by "100" returns
            ' "100" and moves fsRBA on by 8.
            outValLen = CInt(System.Text.Encoding.ASCII.GetString(TByt))
        Catch Ex As Exception
            Return Ex.Message
        End Try
        ' --------------------------------------------------------------
        '   Read the val
        ' --------------------------------------------------------------
        ReDim TByt(outValLen - 1)                       ' Len bytes
        Try
            fs.Seek(fsRBA, IO.SeekOrigin.Begin)         ' Just guard the seek
            TLen = fs.Read(TByt, 0, outValLen)
        Catch Ex As Exception
            Return Ex.Message
        End Try
        fsRBA += TLen                                   ' Inc Byte address
        If TLen <> outValLen Then
            Return "EOF"
        End If
        outVal = System.Text.Encoding.ASCII.GetString(TByt)
        Return ""
    End Function

#End Region
End Module
