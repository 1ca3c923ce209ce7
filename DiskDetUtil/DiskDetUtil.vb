Option Explicit On 

Imports System.Drawing
Imports System.Windows.Forms

Public Class DiskDetUtil
    'Stuff for all products, kept in a common class'
    Public Const HelpFileName As String = "DiskDet.chm"

    Public KnownColorList() As KnownColorRec
    Public QUAVABEXInfo As New QUAVABEXInfo
    Public EMsg As String

    Public DftPiePalette() As SolidBrush = New System.Drawing.SolidBrush() {New SolidBrush(Color.Red), _
                                                                            New SolidBrush(Color.LawnGreen), _
                                                                            New SolidBrush(Color.Blue), _
                                                                            New SolidBrush(Color.Yellow), _
                                                                            New SolidBrush(Color.Purple), _
                                                                            New SolidBrush(Color.Cyan), _
                                                                            New SolidBrush(Color.Black), _
                                                                            New SolidBrush(Color.Brown), _
                                                                            New SolidBrush(Color.Green), _
                                                                            New SolidBrush(Color.Navy)}
    Private ConstZeros As String = "0000000000000000000000000000000000000000"
    'These are the Rijndael Keys used for encrypting and decrypting information.
    Public DiskKey As Byte() = New Byte(31) {}
    Public DiskIV As Byte() = New Byte(31) {}
    Private DiskRM As Security.Cryptography.RijndaelManaged = New Security.Cryptography.RijndaelManaged

    Public Sub New()
        BldKnownColorList()
    End Sub

    Public Function CalcSize(ByVal inLine As LegImgRec) As Long
        Select Case LCase(inLine.SizeMult)
            Case "bytes"
                Return inLine.SizeNum
            Case "kb"
                Return inLine.SizeNum * 1024
            Case "mb"
                Return inLine.SizeNum * 1024 ^ 2
            Case "gb"
                Return inLine.SizeNum * 1024 ^ 3
            Case "tb"
                Return inLine.SizeNum * 1024 ^ 4
            Case Else
                Return inLine.SizeNum
        End Select
    End Function

    Public Function CvtSizes(ByVal inVal As Long) As String
        Dim WorkDec As Decimal
        Dim WorkFmt As Decimal
        Dim WorkMult As String

        If inVal > 1024 ^ 4 Then
            WorkDec = CDec(inVal / 1024 ^ 4)
            WorkFmt = Int(WorkDec * 100) / 100
            WorkMult = CStr(WorkFmt) & " TB"
        ElseIf inVal > 1024 ^ 3 Then
            WorkDec = CDec(inVal / 1024 ^ 3)
            WorkFmt = Int(WorkDec * 100) / 100
            WorkMult = CStr(WorkFmt) & " GB"
        ElseIf inVal > 1024 ^ 2 Then
            WorkDec = CDec(inVal / 1024 ^ 2)
            WorkFmt = Int(WorkDec * 100) / 100
            WorkMult = CStr(WorkFmt) & " MB"
        ElseIf inVal > 1024 Then
            WorkDec = CDec(inVal / 1024)
            WorkFmt = Int(WorkDec * 100) / 100
            WorkMult = CStr(WorkFmt) & " KB"
        Else
            WorkMult = CStr(inVal)
        End If
        CvtSizes = WorkMult
    End Function

    Public Function BldQuotes(ByVal inVal As String, _
                              Optional ByVal ForceAdd As Boolean = True) As String
        Dim RVal As String
        Dim Quote As String
        Dim QuotedPart As String
        Dim DblQuote As Boolean
        Dim CommaFnd As Boolean
        Dim TWork As String
        'Build a quoted string. If there are double quotes in the incoming
        'string, then they are doubled in the outgoing string.
        'If there is a comma in the string and ForceAdd is true, then quotes
        'are added around the entire result string
        'Quote holds each piece before a quote, then the quote put around the result.
        DblQuote = False
        CommaFnd = False
        TWork = inVal
        Do While True
            If InStr(TWork, Chr(34)) = 0 Then
                Exit Do
            End If
            DblQuote = True
            Call ParseStr(TWork, Quote, Chr(34))
            QuotedPart = QuotedPart & Quote & Chr(34) & Chr(34)
        Loop
        If InStr(inVal, ",") > 0 Then
            CommaFnd = True
        End If
        If ForceAdd Or DblQuote Or CommaFnd Then
            Quote = Chr(34)
        End If
        RVal = Quote & QuotedPart & TWork & Quote
        BldQuotes = RVal
    End Function

    Public Function TrimQuotes(ByVal inVal As String) As String
        Dim TWork As String
        'Removes leading and trailing blanks, then one leading and one trailing quote.
        'A value holding only blanks and up to two quotes gives an empty string.
        TWork = Trim(inVal)
        If TWork = "" Or _
           TWork = Chr(34) Or _
           TWork = Chr(34) & Chr(34) Then
            Return ""
        End If
        If Mid(TWork, 1, 1) = Chr(34) Then
            TWork = Mid(TWork, 2)
        End If
        If Mid(TWork, TWork.Length, 1) = Chr(34) Then
            TWork = Mid(TWork, 1, TWork.Length - 1)
        End If
        Return TWork
    End Function

    Public Function CheckDigits(ByVal inString As String) As String
        Dim TDig As Integer
        Dim TLen As Integer
        If inString = "" Then
            Return "Value cannot be blank."
        End If
        TLen = Len(inString)
        For TDig = 1 To TLen
            If InStr("0123456789", Mid(inString, TDig, 1)) = 0 Then
                Return "Value must be digits 0-9."
            End If
        Next TDig
        Return ""
    End Function

    Public Function BoolToChar(ByVal inVal As Boolean) As String
        If inVal Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

    Public Function CharToBool(ByVal inVal As String) As Boolean
        If inVal = "1" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub ShowAbout(ByVal inProductRel As String)
        Dim tAbout As Form = New Form
        Dim tText As TextBox = New TextBox
        tAbout.Text = "About Disk Space Detective"
        tAbout.Width = 300
        tAbout.Height = 400
        With tText
            .Parent = tAbout
            .Dock = DockStyle.Fill
            .Multiline = True
            .ReadOnly = True
            .Text = "Disk Space Detective" & Chr(174) & " - Version " & inProductRel & vbCrLf
            .Text &= "REGISTERED VERSION. LICENSE REQUIRED" & vbCrLf
            .Text &= "Assembly Level  -  " & Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString() & vbCrLf
            .Text &= vbCrLf
            .Text &= Me.QUAVABEXInfo.QUAVABEXName & vbCrLf
            .Text &= Me.QUAVABEXInfo.QUAVABEXAddr1 & vbCrLf
            If Me.QUAVABEXInfo.QUAVABEXAddr2 <> "" Then
                .Text &= Me.QUAVABEXInfo.QUAVABEXAddr2 & vbCrLf
            End If
            .Text &= Me.QUAVABEXInfo.QUAVABEXCity & ", " & _
                     Me.QUAVABEXInfo.QUAVABEXState & "  " & _
                     Me.QUAVABEXInfo.QUAVABEXZip5 & vbCrLf & vbCrLf
            .Text &= "Phone: " & Me.QUAVABEXInfo.QUAVABEXPhone & vbCrLf
            .Text &= "Fax: " & Me.QUAVABEXInfo.QUAVABEXFax & vbCrLf
            .Text &= vbCrLf
            .Text &= Me.QUAVABEXInfo.QUAVABEXHomePage & vbCrLf
            .Text &= Me.QUAVABEXInfo.QUAVABEXSalesEmail & vbCrLf
            .Text &= Me.QUAVABEXInfo.QUAVABEXTechEmail & vbCrLf
            .Text &= vbCrLf
            .Select(0, 0)
        End With
        tAbout.ShowDialog()
        tAbout.Dispose()
    End Sub


    Public Sub ParseStr(ByRef tParm As String, _
                        ByRef tCmd As String, _
                        Optional ByVal inSep As String = ",")
        'FUNCTION   : Parse a parm string into two substrings - string up to 
        '             the command separator and the rest of the string

        Dim SepPos As Integer
        SepPos = InStr(tParm, inSep)
        Select Case SepPos
            Case 0
                tCmd = tParm
                tParm = ""
            Case 1
                tCmd = ""
                If tParm.Length = 1 Then
                    tParm = ""
                Else
                    tParm = Mid(tParm, SepPos + 1)
                End If
            Case tParm.Length
                tCmd = Mid(tParm, 1, SepPos - 1)
                tParm = ""
            Case Else
                tCmd = Mid(tParm, 1, SepPos - 1)
                tParm = Mid(tParm, SepPos + 1)
        End Select
    End Sub

    Public Function ZeroFill(ByVal inDec As Decimal, _
                             ByVal inLen As Integer) As String
        'FUNCTION   : Return a string of digits, of the length
        '             given by inLen. The incoming decimal value
        '             is right-justified, with leading zeroes.
        'ARGUMENTS  : inDec = Decimal value to convert
        '             inLen = Length of resulting string
        'RETURNS    : Decimal value in a numeric string.
        '             Leading zeroes are added.
        '             Loss of precision occurs if the decimal
        '             value or inLen is too small.
        Return Strings.Right(Mid(ConstZeros, 1, inLen) & CStr(inDec), inLen)
    End Function

    Public Function ZeroFill(ByVal inVal As String, _
                             ByVal inLen As Integer) As String
        'FUNCTION   : Return a string of digits, of the length
        '             given by inLen. The incoming numeric string
        '             is right-justified, with leading zeroes.
        'ARGUMENTS  : inVal = Numeric string value to convert
        '             inLen = Length of resulting string
        'RETURNS    : Numeric string value 
        '             Leading zeroes are added.
        '             Loss of precision occurs if the string 
        '             value or inLen is too small.
        Return Strings.Right(Mid(ConstZeros, 1, inLen) & inVal, inLen)
    End Function

    Public Sub AddFld(ByRef oa As String, _
                      ByVal inVal As String, _
                      Optional ByVal LengthLen As Integer = 4)
        'FUNCTION   : Add a field using a length field of the specified
        '             length.
        Dim tLen As Integer
        Dim LenStr As String

        If inVal Is Nothing Then
            tLen = 0
        Else
            tLen = inVal.Length
        End If
        LenStr = ZeroFill(tLen, LengthLen)
        oa = oa & LenStr & inVal
    End Sub

    Public Sub RtvFld(ByRef ParmArea As String, _
                      ByRef outStr As String, _
                      ByRef outLen As Integer, _
                      Optional ByVal LengthLen As Integer = 4)
        'FUNCTION   : Retrieve a field using a length field of the specified
        '             length, and returning an outStr and outLen
        Dim OurErr As String
        Dim ErrMsg As String
        OurErr = ""
        '-------------- Do we have sufficient bytes to extract a field?
        If ParmArea.Length < LengthLen Then
            OurErr = "Length shorter than " & CStr(LengthLen) & " bytes."
        Else
            '----------- Is this a number?
            ErrMsg = CheckDigits(Mid(ParmArea, 1, LengthLen))
            If ErrMsg <> "" Then
                OurErr = "Length must be digits."
            Else
                outLen = CInt(Mid(ParmArea, 1, LengthLen))
                '------- Do we have sufficient bytes to extract a field?
                If ParmArea.Length < LengthLen + outLen Then
                    OurErr = "Length shorter than calculated parm length."
                Else
                    '--- Get the value from the ParmArea.
                    outStr = Mid(ParmArea, LengthLen + 1, outLen)
                    If ParmArea.Length = LengthLen + outLen Then
                        ParmArea = ""
                    Else
                        ParmArea = Mid(ParmArea, LengthLen + 1 + outLen)
                    End If
                End If
            End If
        End If
        If OurErr <> "" Then
            Throw New ApplicationException(OurErr)
        End If
    End Sub

    Public Sub AddCSVFld(ByRef oa As String, _
                         ByVal inVal As String, _
                         Optional ByVal ForceAdd As Boolean = False)
        'FUNCTION   : Add to a string (presumed to be contents of
        '             a CSV cell) further data, usually from a string.
        'ARGUMENTS  : oa       = area being added to. It is assumed to
        '                        contain valid CSV data.
        '             inVal    = string to be converted and added, if
        '                        needed.
        '             ForceAdd = add the quotes, even if not needed
        Dim Comma As String
        Dim CommaFnd As Boolean
        Dim Quote As String
        Dim QuotedPart As String
        Dim TWork As String
        Dim DblQuote As Boolean

        CommaFnd = False
        If InStr(inVal, ",") > 0 Then
            CommaFnd = True
        End If
        DblQuote = False
        Do While True
            If InStr(inVal, Chr(34)) = 0 Then
                Exit Do
            End If
            DblQuote = True
            Call ParseStr(inVal, TWork, Chr(34))
            QuotedPart = QuotedPart & TWork & Chr(34) & Chr(34)
        Loop

        If CommaFnd Or DblQuote Or ForceAdd Then
            Quote = Chr(34)
        End If
        If RTrim(oa) <> "" Then
            Comma = ","
        End If
        oa = RTrim(oa) & Comma & Quote & QuotedPart & inVal & Quote
    End Sub

    Public Sub RtvCSVFld(ByRef ParmArea As String, _
                         ByRef outStr As String)
        'FUNCTION   : Retrieve the next CSV field from the incoming data
        '             string, as AddCSVFld wrote it. The field and its comma
        '             are taken off ParmArea, which is "" after the last field.
        'ARGUMENTS  : ParmArea = area being extracted from.
        '                        It is assumed to contain valid CSV data.
        '             outStr   = string to be returned.
        Dim CurrChar As String
        Dim QuotePos As Integer
        outStr = ""
        Dim OurErr As String
        OurErr = ""
        If ParmArea = "" Then
        Else
            CurrChar = Mid(ParmArea, 1, 1)
            Select Case CurrChar
                Case Chr(34)
                    '---- The closing quote is the first one that is not doubled.
                    QuotePos = 2
                    Do
                        QuotePos = InStr(QuotePos, ParmArea, Chr(34))
                        If QuotePos = 0 Then
                            OurErr = "Closing quote not found."
                            Exit Do
                        End If
                        If Mid(ParmArea, QuotePos + 1, 1) <> Chr(34) Then
                            outStr = Mid(ParmArea, 2, QuotePos - 2).Replace(Chr(34) & Chr(34), Chr(34))
                            ParmArea = Mid(ParmArea, QuotePos + 1)
                            If Mid(ParmArea, 1, 1) = "," Then ParmArea = Mid(ParmArea, 2)
                            Exit Do
                        End If
                        QuotePos = QuotePos + 2
                    Loop
                Case ","
                    ParmArea = Mid(ParmArea, 2)
                Case Else
                    Call ParseStr(ParmArea, outStr, ",")
            End Select
        End If
        If OurErr <> "" Then
            Throw New ApplicationException(OurErr)
        End If
    End Sub

    Public Function CellToStr(ByVal inString As String) As String
        'Routine to convert a string from Base64 format to a normal string
        Dim Work_Str As String
        Dim Bytes() As Byte
        Work_Str = Trim(inString)
        If Work_Str = "" Then
            Return ""
        End If
        If Mid(Work_Str, 1, 1) = Chr(34) Then
            Work_Str = Mid(Work_Str, 2)
        End If
        If Mid(Work_Str, Work_Str.Length, 1) = Chr(34) Then
            Work_Str = Mid(Work_Str, 1, Work_Str.Length - 1)
        End If
        Try
            Bytes = Convert.FromBase64String(Work_Str)
        Catch ex As Exception
            Throw ex
        End Try
        Return System.Text.ASCIIEncoding.ASCII.GetString(Bytes)
    End Function

    Public Function StrToCell(ByVal inString As String) As String
        'Routine to convert a sstring to Base64 format, then enclose in quotes for CSV
        Dim Bytes() As Byte = System.Text.ASCIIEncoding.ASCII.GetBytes(inString)
        Return Chr(34) & Convert.ToBase64String(Bytes) & Chr(34)
    End Function

    Public Function FromHex(ByVal inStr As String) As Byte()
        Dim ByteLoop As Integer
        Dim CharPos As Integer
        Dim ByteVal As Integer
        Dim Result() As Byte
        ReDim Result(Len(inStr) / 2 - 1)
        CharPos = 1
        For ByteLoop = 1 To Len(inStr) / 2
            ByteVal = Strings.InStr("0123456789ABCDEF", Mid(inStr, CharPos, 1)) - 1
            CharPos = CharPos + 1
            ByteVal = (16 * ByteVal) + Strings.InStr("0123456789ABCDEF", Mid(inStr, CharPos, 1)) - 1
            CharPos = CharPos + 1
            Result(ByteLoop - 1) = CByte(ByteVal)
        Next ByteLoop
        FromHex = Result
    End Function

    Public Function ToHex(ByVal inByte() As Byte) As String
        Dim ByteLoop As Integer
        Dim TAByte As String
        For ByteLoop = 0 To inByte.Length - 1
            TAByte = Hex(inByte(ByteLoop))
            If TAByte.Length = 1 Then
                TAByte = "0" & TAByte
            End If
            ToHex = ToHex & TAByte
        Next ByteLoop
    End Function

    Private Sub BldKnownColorList()
        'Build the table of known colors, with accessible names.
        Erase KnownColorList
        Dim TColor As Color = Color.FromArgb(0)
        Dim TCursor As KnownColor
        For TCursor = CType(0, KnownColor) To KnownColor.YellowGreen
            TColor = Color.FromKnownColor(TCursor)
            If TColor.IsNamedColor Then
                If KnownColorList Is Nothing Then
                    ReDim KnownColorList(0)
                Else
                    ReDim Preserve KnownColorList(KnownColorList.Length)
                End If
                KnownColorList(UBound(KnownColorList)).Name = TColor.Name
                KnownColorList(UBound(KnownColorList)).Image = _
                    BldImage(TColor.Name)
            End If
        Next TCursor
    End Sub

    Public Sub SubKnownColor(ByRef inColor As String)
        'Given a text version of a known color, or perhaps digits, return a nicely formated one
        'or the original.
        Dim TColor As KnownColorRec
        For Each TColor In KnownColorList
            If LCase(inColor) = LCase(TColor.Name) Then
                inColor = TColor.Name
            End If
        Next
    End Sub

    Public Function EditColor(ByVal inColor As String) As String
        'Given an incoming color name or ff, red, green, blue string value,
        'return a validity rating
        Dim TFnd As Boolean
        Dim TLoop As Integer
        Dim RStr As String
        RStr = "Value must be a known color, or in the format ffRRGGBB."
        If inColor = "" Then
            Return ("You must specify a color.")
        End If
        If inColor.Length >= 2 Then
            If LCase(Mid(inColor, 1, 2)) = "ff" Then
                If inColor.Length <> 8 Then
                    GoTo EditColorCheckKnown
                End If
                For TLoop = 3 To 8
                    If InStr("01234567890abcdef", LCase(Mid(inColor, TLoop, 1))) = 0 Then
                        GoTo EditColorCheckKnown
                    End If
                Next TLoop
                Return ("")
            End If
        End If
EditColorCheckKnown:
        Dim TWork As KnownColorRec
        For Each TWork In KnownColorList
            If LCase(TWork.Name) = LCase(inColor) Then
                TFnd = True
                Exit For
            End If
        Next TWork
        If Not TFnd Then
            Return RStr
        End If
        Return ""
    End Function

    Public Function GetColor(ByVal inColor As String) As System.Drawing.Color
        'Given either an incoming color name from Known colors, or ff, then red, green, blue, 
        'values, find and return what is known as a VB.NET color.
        Dim TLoop As Long
        'ff002173
        If LCase(Mid(inColor, 1, 2)) = "ff" Then
            If inColor.Length <> 8 Then
                GoTo GetColorCheckKnown
            End If
            For TLoop = 3 To 8
                If InStr("01234567890abcdef", LCase(Mid(inColor, TLoop, 1))) = 0 Then
                    GoTo GetColorCheckKnown
                End If
            Next TLoop
            Dim HexColor As Color = Color.FromArgb(255, _
                                                   CInt(Convert.ToInt64(Mid(inColor, 3, 2), 16)), _
                                                   CInt(Convert.ToInt64(Mid(inColor, 5, 2), 16)), _
                                                   CInt(Convert.ToInt64(Mid(inColor, 7, 2), 16)))
            GetColor = HexColor
            Exit Function
        End If
        '------------ Check to see if the incoming color is in the table of 
        '             known colors. If so, then return that color.
GetColorCheckKnown:
        Try
            Dim cc As ColorConverter = New ColorConverter()
            Dim TColor As Color = CType(cc.ConvertFromString(inColor), Color)
            Return TColor
        Catch ex As Exception
            GoTo GetColorDefault
        End Try
        '------------ Return a default value if we could not find a color.
GetColorDefault:
        Return Color.White
    End Function

    Public Function BldImage(ByVal inColor As String) As Image
        '------- build a 16x16 image using the inColor
        Dim bmp As New Bitmap(16, 16)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim BoxPen As New Pen(Color.Black)
        Dim FillBrush As New SolidBrush(GetColor(inColor))
        g.DrawRectangle(BoxPen, 1, 1, 14, 14)
        g.FillRectangle(FillBrush, 2, 2, 13, 13)
        BoxPen.Dispose() : FillBrush.Dispose() : g.Dispose()
        Return bmp
    End Function

    Public Function GetLegend(ByVal inSet As String) As LegImgRec()
        'Define the structure of the Legend. An array is created, containing the following information
        'for each element:
        'ColorName                The name of the color used for an item
        'SizeNum                  The numeric length for an item
        'SizeMult                 The multiplier for an item

        'This routine extracts this information from the incoming object.
        'If (inSet) is a blank string, then Nothing is returned.
        'Otherwise, an array of values is extracted from (inSet). (inSet) holds, separated
        'by commas, the size of the table, then for each item its color name, its numeric
        'size and its size multiplier.
        Dim ErrMsg As String
        Dim ItemCnt As Integer
        Dim ItemLoop As Integer
        Dim TWorkColor As String
        Dim TWorkNum As String
        Dim TWorkMult As String
        Dim WorkLegend() As LegImgRec
        ReDim WorkLegend(4)
        Dim TInVal As String = inSet
        If TInVal = "" Then
            Return Nothing
        End If
        Call ParseStr(TInVal, TWorkNum, ",")
        TWorkNum = TrimQuotes(TWorkNum)
        ErrMsg = CheckDigits(TWorkNum)
        If ErrMsg <> "" Then
            Return Nothing
        End If
        ItemCnt = CInt(TWorkNum)
        If ItemCnt <> WorkLegend.Length Then
            Return Nothing
        End If
        For ItemLoop = 0 To ItemCnt - 1
            Call ParseStr(TInVal, TWorkColor, ",")
            Call ParseStr(TInVal, TWorkNum, ",")
            Call ParseStr(TInVal, TWorkMult, ",")
            TWorkColor = TrimQuotes(TWorkColor)
            TWorkNum = TrimQuotes(TWorkNum)
            TWorkMult = TrimQuotes(TWorkMult)
            ErrMsg = EditColor(TWorkColor)
            If ErrMsg <> "" Then
                Return (Nothing)
            End If
            ErrMsg = CheckDigits(TWorkNum)
            If ErrMsg <> "" Then
                Return (Nothing)
            End If
            Select Case LCase(TWorkMult)
                Case "bytes"
                    TWorkMult = LCase(TWorkMult)
                Case "kb", "mb", "gb"
                    TWorkMult = UCase(TWorkMult)
                Case "tb"
                    TWorkMult = UCase(TWorkMult)
                Case Else
                    Return (Nothing)
            End Select
            WorkLegend(ItemLoop).ColorName = TWorkColor
            WorkLegend(ItemLoop).SizeNum = CInt(TWorkNum)
            WorkLegend(ItemLoop).SizeMult = TWorkMult
        Next ItemLoop
        Return WorkLegend
    End Function

    Public Function BldDftImgTbl() As LegImgRec()
        'Construct a default version of the legend, with 5 items.
        Dim LegImg() As LegImgRec
        ReDim LegImg(4)

        LegImg(0).ColorName = "Red"
        LegImg(0).SizeNum = 1
        LegImg(0).SizeMult = "GB"

        LegImg(1).ColorName = "Orange"
        LegImg(1).SizeNum = 100
        LegImg(1).SizeMult = "MB"

        LegImg(2).ColorName = "Yellow"
        LegImg(2).SizeNum = 10
        LegImg(2).SizeMult = "MB"

        LegImg(3).ColorName = "Green"
        LegImg(3).SizeNum = 1
        LegImg(3).SizeMult = "MB"

        LegImg(4).ColorName = "White"
        LegImg(4).SizeNum = 0
        LegImg(4).SizeMult = "bytes"

        Return LegImg
    End Function

    Public Function ReadEncr(ByRef srSes As System.IO.StreamReader) As String
        Dim EncrBuf(10000) As Byte
        Dim EncrLen As Integer
        Dim DecrBuf(10000) As Byte
        Dim DecrLen As Integer
        Dim ErrMsg As String
        Dim FromFile As String
        Dim WorkByte() As Byte
        Dim Rslt As Integer
        Try
            FromFile = srSes.ReadLine
        Catch ex As Exception
            ErrMsg = "Error reading session file:" & ex.Message
            GoTo DoneReading
        End Try
        Try
            WorkByte = Convert.FromBase64String(FromFile)
        Catch ex As Exception
            ErrMsg = "Error converting from Base64:" & ex.Message
            GoTo DoneReading
        End Try
        If WorkByte.Length > EncrBuf.Length Then ReDim EncrBuf(WorkByte.Length - 1)
        Array.Copy(WorkByte, 0, EncrBuf, 0, WorkByte.Length)
        EncrLen = WorkByte.Length
        Rslt = DecrBlock(EncrBuf, EncrLen, DecrBuf, DecrLen, DiskRM, DiskKey, DiskIV)
        If Rslt Then
            ErrMsg = "Error decrypting session data:" & Me.EMsg
            GoTo DoneReading
        End If
DoneReading:
        If ErrMsg <> "" Then
            Throw New Exception(ErrMsg)
        End If
        Return System.Text.ASCIIEncoding.ASCII.GetString(DecrBuf, 0, DecrLen)
    End Function

    Public Sub WriteEncr(ByRef swSes As System.IO.StreamWriter, _
                         ByVal inVal As String)
        Dim EncrBuf(10000) As Byte
        Dim EncrLen As Integer
        Dim DecrBuf(10000) As Byte
        Dim DecrLen As Integer
        Dim ErrMsg As String
        Dim ToFile As String
        Dim WorkByte() As Byte
        Dim Rslt As Integer
        WorkByte = System.Text.ASCIIEncoding.ASCII.GetBytes(inVal)
        If WorkByte.Length > DecrBuf.Length Then ReDim DecrBuf(WorkByte.Length - 1)
        Array.Copy(WorkByte, 0, DecrBuf, 0, WorkByte.Length)
        DecrLen = WorkByte.Length
        Rslt = EncrBlock(DecrBuf, DecrLen, EncrBuf, EncrLen, DiskRM, DiskKey, DiskIV)
        If Rslt Then
            ErrMsg = "Error decrypting session data:" & Me.EMsg
            GoTo DoneWriting
        End If
        Try
            ToFile = Convert.ToBase64String(EncrBuf, 0, EncrLen)
        Catch ex As Exception
            ErrMsg = "Error converting from Base64:" & ex.Message
            GoTo DoneWriting
        End Try
        Try
            swSes.WriteLine(ToFile)
        Catch ex As Exception
            ErrMsg = "Error writing session file:" & ex.Message
            GoTo DoneWriting
        End Try
DoneWriting:
        If ErrMsg <> "" Then
            Throw New Exception(ErrMsg)
        End If
    End Sub


    'Encryption/Decryption. 
    ' Given a Rij Managed, with values and an input block buffer, 
    ' create an output buffer, containing the incoming information encrypted or decrypted.
    Public Function EncrBlock(ByRef inBuff() As Byte, _
                              ByRef inLen As Integer, _
                              ByRef outBuff() As Byte, _
                              ByRef outLen As Integer, _
                              ByVal inRM As Security.Cryptography.RijndaelManaged, _
                              ByVal inKey() As Byte, _
                              ByVal inIV() As Byte) As Integer
        Return TransBlock(inBuff, inLen, outBuff, outLen, inRM, inKey, inIV, True)
    End Function

    Public Function DecrBlock(ByRef inBuff() As Byte, _
                              ByRef inLen As Integer, _
                              ByRef outBuff() As Byte, _
                              ByRef outLen As Integer, _
                              ByVal inRM As Security.Cryptography.RijndaelManaged, _
                              ByVal inKey() As Byte, _
                              ByVal inIV() As Byte) As Integer
        Return TransBlock(inBuff, inLen, outBuff, outLen, inRM, inKey, inIV, False)
    End Function

    Private Function TransBlock(ByRef inBuff() As Byte, _
                                ByRef inLen As Integer, _
                                ByRef outBuff() As Byte, _
                                ByRef outLen As Integer, _
                                ByVal inRM As Security.Cryptography.RijndaelManaged, _
                                ByVal inKey() As Byte, _
                                ByVal inIV() As Byte, _
                                ByVal EncrDecr As Boolean) As Integer
        Dim Rslt As Integer
        Dim TrCr As Security.Cryptography.ICryptoTransform
        Dim WorkByte() As Byte

        Me.EMsg = ""
        Try
            With inRM
                .BlockSize = 256
                .Padding = Security.Cryptography.PaddingMode.PKCS7
            End With
            If EncrDecr = True Then
                TrCr = inRM.CreateEncryptor(inKey, inIV)
            Else
                TrCr = inRM.CreateDecryptor(inKey, inIV)
            End If
            WorkByte = TrCr.TransformFinalBlock(inBuff, 0, inLen)
            TrCr.Dispose()
            TrCr = Nothing
        Catch ex As Exception
            Rslt = -10
            Me.EMsg = ex.Message
            If Not TrCr Is Nothing Then TrCr.Dispose()
            Return (Rslt)
        End Try
        If WorkByte.Length > outBuff.Length Then ReDim outBuff(WorkByte.Length - 1)
        Array.Copy(WorkByte, 0, outBuff, 0, WorkByte.Length)
        outLen = WorkByte.Length

        Return (Rslt)
    End Function

End Class
