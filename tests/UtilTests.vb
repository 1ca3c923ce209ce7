''' <summary>
''' Unit tests for the DiskDetUtil helpers: size formatting and multipliers, quoting and splitting,
''' length-prefixed and CSV field packing, color and legend validation, hex and cell encoding,
''' encrypted line I/O, and version padding. Most tests pair a writer with its reader and check the
''' round trip. Where fields are consumed from a shared area, they also check that the area ends
''' empty. xUnit builds a new class instance for each test, so the keys set on Util in one test do
''' not reach another.
''' </summary>
Public Class UtilTests
    Private ReadOnly Util As New DiskDetUtil.DiskDetUtil

    <Theory>
    <InlineData(1024L, "1024")>
    <InlineData(1536L, "1.5 KB")>
    <InlineData(3145728L, "3 MB")>
    <InlineData(2684354560L, "2.5 GB")>
    <InlineData(1649267441664L, "1.5 TB")>
    Sub CvtSizesPicksTheUnitAboveEachPowerOf1024(ByVal Size As Long, ByVal Expected As String)
        ' A unit is used only above its power of 1024, so 1024 stays "1024". 1536 is 1.5 × 1024,
        ' giving "1.5 KB", and 2684354560 is 2.5 × 1024³, giving "2.5 GB".
        Assert.Equal(Expected, Util.CvtSizes(Size))
    End Sub

    <Fact>
    Sub CalcSizeAppliesEachMultiplier()
        Dim Rec As New DiskDetUtil.LegImgRec With {.SizeNum = 3}
        ' Unit names match without regard to case, and an unknown unit such as "xx" counts as
        ' bytes. For example, 3 KB is 3 × 1024 = 3072.
        For Each Pair In {Tuple.Create("bytes", 3L), Tuple.Create("KB", 3072L), Tuple.Create("mb", 3145728L), Tuple.Create("GB", 3221225472L), Tuple.Create("TB", 3298534883328L), Tuple.Create("xx", 3L)}
            Rec.SizeMult = Pair.Item1
            Assert.Equal(Pair.Item2, Util.CalcSize(Rec))
        Next
    End Sub

    <Fact>
    Sub BldQuotesDoublesInnerQuotesAndTrimQuotesTakesOffOneLevel()
        ' With False, quotes are added only when the value has a quote or comma, and inner quotes
        ' are doubled. With no second argument, quotes are always added.
        Assert.Equal("""a""""b""", Util.BldQuotes("a""b", False))
        Assert.Equal("""x,y""", Util.BldQuotes("x,y", False))
        Assert.Equal("plain", Util.BldQuotes("plain", False))
        Assert.Equal("""plain""", Util.BldQuotes("plain"))
        ' TrimQuotes drops the surrounding spaces and one pair of quotes, but leaves doubled inner
        ' quotes doubled.
        Assert.Equal("a""""b", Util.TrimQuotes("  ""a""""b"" "))
        Assert.Equal("", Util.TrimQuotes(" """" "))
    End Sub

    <Fact>
    Sub ParseStrSplitsAtTheFirstSeparator()
        Dim Parm As String = "ab,cd,ef", Cmd As String = Nothing
        ' Both arguments are updated. Cmd gets the text before the first separator and Parm keeps
        ' the rest, comma by default. With no separator, all of the text goes to Cmd and Parm
        ' becomes empty.
        Util.ParseStr(Parm, Cmd) : Assert.Equal({"ab", "cd,ef"}, {Cmd, Parm})
        Parm = ",x" : Util.ParseStr(Parm, Cmd) : Assert.Equal({"", "x"}, {Cmd, Parm})
        Parm = "x," : Util.ParseStr(Parm, Cmd) : Assert.Equal({"x", ""}, {Cmd, Parm})
        Parm = "x=y" : Util.ParseStr(Parm, Cmd, "=") : Assert.Equal({"x", "y"}, {Cmd, Parm})
        Parm = "last" : Util.ParseStr(Parm, Cmd) : Assert.Equal({"last", ""}, {Cmd, Parm})
    End Sub

    <Fact>
    Sub RtvFldReturnsWhatAddFldWroteAndRejectsBadLengths()
        Dim Area As String = "", Fld As String = Nothing, Len As Integer
        ' Each field is a zero-padded length of the given width followed by the value, and Nothing
        ' is written as length 0. Here that gives "0003"+"abc", then "0000", then "00005"+"12345".
        Util.AddFld(Area, "abc", 4)
        Util.AddFld(Area, Nothing, 4)
        Util.AddFld(Area, "12345", 5)
        Assert.Equal("0003abc000000005" & "12345", Area)
        Util.RtvFld(Area, Fld, Len, 4) : Assert.Equal("abc", Fld)
        Util.RtvFld(Area, Fld, Len, 4) : Assert.Equal("", Fld)
        Util.RtvFld(Area, Fld, Len, 5) : Assert.Equal("12345", Fld)
        Assert.Equal("", Area)
        ' Each bad area is rejected with an exact message: fewer characters than the prefix width,
        ' a non-digit prefix, or a declared length longer than the text left.
        For Each Bad In {Tuple.Create("001", "Length shorter than 4 bytes."), Tuple.Create("00x1a", "Length must be digits."), Tuple.Create("0009abc", "Length shorter than calculated parm length.")}
            Dim ex = Assert.Throws(Of ApplicationException)(Sub() Util.RtvFld(Bad.Item1, Fld, Len, 4))
            Assert.Equal(Bad.Item2, ex.Message)
        Next
    End Sub

    <Fact>
    Sub RtvCSVFldReturnsEachFieldAddCSVFldWrote()
        Dim Values As String() = {"plain", "with,comma", "say ""hi""", "forced"}
        Dim Area As String = ""
        Util.AddCSVFld(Area, Values(0))
        Util.AddCSVFld(Area, Values(1))
        Util.AddCSVFld(Area, Values(2))
        Util.AddCSVFld(Area, Values(3), True)
        ' Fields are comma-separated, and only those holding a comma or quote are quoted, with
        ' inner quotes doubled. True forces the quotes.
        Assert.Equal("plain,""with,comma"",""say """"hi"""""",""forced""", Area)
        For Each Value In Values
            Dim Fld As String = Nothing
            ' Each call removes one field and its separator from Area and undoes the quoting.
            Util.RtvCSVFld(Area, Fld)
            Assert.Equal(Value, Fld)
        Next
        Assert.Equal("", Area)
        Dim Open As String = """no end,x"
        ' A quote that is never closed throws instead of returning a partial field.
        Assert.Throws(Of ApplicationException)(Sub() Util.RtvCSVFld(Open, Nothing))
    End Sub

    <Fact>
    Sub EditColorAndGetColorTakeKnownNamesAndArgbHex()
        ' EditColor returns "" for a valid value, otherwise the error text. It accepts known names
        ' in any case or ff followed by six hex digits.
        Assert.Equal("", Util.EditColor("lawngreen"))
        Assert.Equal("", Util.EditColor("ff102030"))
        Assert.Equal("You must specify a color.", Util.EditColor(""))
        Assert.Equal("Value must be a known color, or in the format ffRRGGBB.", Util.EditColor("ff1020zz"))
        Assert.Equal("Value must be a known color, or in the format ffRRGGBB.", Util.EditColor("NoSuchColor"))
        Assert.Equal(Color.FromArgb(255, &H10, &H20, &H30).ToArgb(), Util.GetColor("FF102030").ToArgb())
        Assert.Equal(Color.Navy.ToArgb(), Util.GetColor("Navy").ToArgb())
        ' GetColor falls back to White for an unknown name rather than failing.
        Assert.Equal(Color.White, Util.GetColor("NoSuchColor"))
        Dim Name As String = "navy"
        ' The name is rewritten in place with the known color's own casing.
        Util.SubKnownColor(Name)
        Assert.Equal("Navy", Name)
    End Sub

    <Fact>
    Sub GetLegendTakesFiveLevelsOrNothing()
        ' The legend is a count followed by five color, size, unit triples.
        Dim Good As String = """5"",""Blue"",""2"",""gb"",""Orange"",""100"",""MB"",""Yellow"",""10"",""MB"",""Green"",""1"",""kb"",""White"",""0"",""Bytes"""
        Dim Legend = Util.GetLegend(Good)
        Assert.Equal(5, Legend.Length)
        Assert.Equal({"Blue", "2", "GB"}, {Legend(0).ColorName, CStr(Legend(0).SizeNum), Legend(0).SizeMult})
        ' Units come back normalized, for example "gb" as "GB" and "Bytes" as "bytes".
        Assert.Equal({"KB", "bytes"}, {Legend(3).SizeMult, Legend(4).SizeMult})
        Assert.Null(Util.GetLegend(""))
        ' Nothing is returned for a count other than 5, an unknown color, a non-numeric size or an
        ' unknown unit.
        Assert.Null(Util.GetLegend(Good.Replace("""5""", """4""")))
        Assert.Null(Util.GetLegend(Good.Replace("Blue", "Bleu")))
        Assert.Null(Util.GetLegend(Good.Replace("""100""", """1x0""")))
        Assert.Null(Util.GetLegend(Good.Replace("gb", "PB")))
    End Sub

    <Fact>
    Sub FromHexReadsWhatToHexWrote()
        Dim Bytes As Byte() = {0, 9, 10, 171, 255}
        ' Each byte becomes two uppercase hex digits, for example 171 becomes AB.
        Assert.Equal("00090AABFF", Util.ToHex(Bytes))
        Assert.Equal(Bytes, Util.FromHex("00090AABFF"))
    End Sub

    <Fact>
    Sub CellToStrReadsWhatStrToCellWrote()
        ' A value holding a line break and quotes is stored as a quoted cell, and CellToStr turns
        ' it back exactly.
        Dim Cell As String = Util.StrToCell("line one" & vbCrLf & "x=""y""")
        Assert.StartsWith("""", Cell)
        Assert.Equal("line one" & vbCrLf & "x=""y""", Util.CellToStr(Cell))
        ' A blank cell reads as an empty string.
        Assert.Equal("", Util.CellToStr("  "))
    End Sub

    <Fact>
    Sub ReadEncrReadsWhatWriteEncrWroteWithTheSameKeyOnly()
        Dim Mem As New MemoryStream
        ' WriteEncr and ReadEncr take their key and IV from these properties, so both must be set
        ' before writing.
        Util.DiskKey = Text.Encoding.ASCII.GetBytes(New String("k"c, 32))
        Util.DiskIV = Util.DiskKey
        Dim Sw As New StreamWriter(Mem)
        Util.WriteEncr(Sw, "Release=""2.5.0000""")
        Util.WriteEncr(Sw, "")
        Sw.Flush()
        ' The plain text must not appear in the written bytes.
        Assert.DoesNotContain("Release", Text.Encoding.ASCII.GetString(Mem.ToArray()))
        Dim Sr As New StreamReader(New MemoryStream(Mem.ToArray()))
        Assert.Equal("Release=""2.5.0000""", Util.ReadEncr(Sr))
        ' An empty line must also come back exactly as written.
        Assert.Equal("", Util.ReadEncr(Sr))
        ' Changing only the key must make reading fail, with a message that starts "Error
        ' decrypting session data:".
        Util.DiskKey = Text.Encoding.ASCII.GetBytes(New String("j"c, 32))
        Sr = New StreamReader(New MemoryStream(Mem.ToArray()))
        Assert.StartsWith("Error decrypting session data:", Assert.ThrowsAny(Of Exception)(Function() Util.ReadEncr(Sr)).Message)
    End Sub

    <Fact>
    Sub QUAVABEXVersionPadsItsFields()
        Dim Ver As New DiskDetUtil.QUAVABEXVersion("2.5.34")
        ' Block8 pads the major and minor parts to two digits and the build to four, so 2.5.34
        ' becomes 02 05 0034.
        Assert.Equal("02050034", Ver.Block8)
        Assert.Equal("2.5.0034", Ver.DotDec)
        ' Formatting the object yields DotDec, which keeps the major and minor parts unpadded.
        Assert.Equal("2.5.0034", String.Format("{0}", Ver))
        Dim NoBuild As New DiskDetUtil.QUAVABEXVersion("2.5")
        ' A missing build is taken as 0, giving 0000 in both forms.
        Assert.Equal({"02050000", "2.5.0000"}, {NoBuild.Block8, NoBuild.DotDec})
    End Sub
End Class
