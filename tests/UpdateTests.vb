''' <summary>
''' Runs the Update program's Main with option letters and folder arguments, then checks its exit
''' code, the Settings.inf it leaves behind and any messages it shows. A fresh install writes
''' defaults. A repair keeps valid settings and mends an invalid legend. An upgrade packs settings
''' into a temp file that the next install reads back and deletes. Several tests read Settings.inf
''' by bare name, so they rely on the current directory being where Main's settings end up.
''' </summary>
Public Class UpdateTests
    ''' <summary>
    ''' Used only to unpack the length-prefixed fields of the upgrade temp file.
    ''' </summary>
    Private ReadOnly Util As New DiskDetUtil.DiskDetUtil

    <Fact>
    Sub InstallNewWritesDefaultSettings()
        Dim Dir As String = NewWorkDir()
        Assert.Equal(0, Update.Module1.Main(UpdArgs("I", Dir, "", "new")))
        Dim Lines As String() = File.ReadAllLines(Path.Combine(Dir, "Settings.inf"))
        ' The release is padded to a four-digit build, and it must be the first line.
        Assert.Equal("""ProductRel""=""2.5.0000""", Lines(0))
        Assert.Contains("""MaxLargeFiles""=""100""", Lines)
        Assert.Contains("""TempPW""=""<temp-password>""", Lines)
        ' The palette and legend are the sixth and seventh lines, and they hold CSV lists inside a
        ' quoted value, so their inner quotes are doubled twice.
        Assert.StartsWith("""PiePalette""=""""""Red"""",""""LawnGreen""""", Lines(5))
        Assert.StartsWith("""Legend""=""""""5"""",""""Red"""",""""1"""",""""GB""""", Lines(6))
    End Sub

    <Fact>
    Sub RepairKeepsTheSavedLegendAndPaletteAndMendsABadOne()
        Dim Dir As String = WriteSettings("F1F2F3F4F5F6")
        Dim Before As String = File.ReadAllText("Settings.inf")
        Assert.Equal(0, Update.Module1.Main(UpdArgs("I", Dir, "", "installed")))
        ' A repair over valid settings must leave the file byte-for-byte unchanged.
        Assert.Equal(Before, File.ReadAllText("Settings.inf"))

        ' A misspelled color makes the saved legend invalid, so this repair has to replace it.
        WriteSettings("F1F2F3F4F5F6", CustomLegend.Replace("Blue", "Bleu"))
        Assert.Equal(0, Update.Module1.Main(UpdArgs("I", Environment.CurrentDirectory, "", "installed")))
        Assert.Contains("""Legend""=""""""5"""",""""Red"""",""""1"""",""""GB""""", File.ReadAllText("Settings.inf"))
        ' The default legend replaces only the bad legend, and a saved color still survives.
        Assert.Contains("Navy", File.ReadAllText("Settings.inf"))
    End Sub

    <Fact>
    Sub UpgradeSavesSettingsToTheTempFileAndTheNewReleaseRestoresThem()
        Dim Dir As String = WriteSettings("F1F2F3F4F5F6")
        Dim Before As String = File.ReadAllText("Settings.inf")
        Assert.Equal(0, Update.Module1.Main(UpdArgs("U", Dir, "old", "")))
        Dim TempFile As String = Path.Combine(Dir, "win", "Temp", "QUAVABEX Disk Space Detective.txt")
        Dim Area As String = File.ReadAllText(TempFile), Fld As String = Nothing, Len As Integer
        ' The temp file holds seven fields in this order, each with a five-digit length prefix.
        For Each Expected In {"2.5.0000", Dir, "3", "", "F1F2F3F4F5F6", CustomPalette, CustomLegend}
            Util.RtvFld(Area, Fld, Len, 5)
            Assert.Equal(Expected, Fld)
        Next
        ' Reading all seven fields must consume the whole file, leaving nothing trailing.
        Assert.Equal("", Area)

        File.Delete("Settings.inf")
        ' An install with a newer release restores from the temp file and deletes it, and only the
        ' padded release changes.
        Assert.Equal(0, Update.Module1.Main(UpdArgs("I", Dir, "", "", "2.6.0")))
        Assert.False(File.Exists(TempFile))
        Assert.Equal(Before.Replace("2.5.0000", "2.6.0000"), File.ReadAllText("Settings.inf"))
    End Sub

    <Fact>
    Sub FullUninstallDeletesSettings()
        Dim Dir As String = WriteSettings("F1F2F3F4F5F6")
        ' With the third and fourth arguments empty, "U" is a full uninstall, unlike the "old"
        ' upgrade run.
        Assert.Equal(0, Update.Module1.Main(UpdArgs("U", Dir, "", "")))
        Assert.False(File.Exists("Settings.inf"))
    End Sub

    <Fact>
    Sub ArgumentChecksWarnAndCancelOnlyAShortInstall()
        Dim Dir As String = WriteSettings("F1F2F3F4F5F6")
        Using Answer As New DialogAnswerer
            ' Too few arguments makes an install return 1 and cancel, while a short uninstall
            ' returns 0 and continues.
            Assert.Equal(1, Update.Module1.Main({"I", "2.5.0", "Disk Space Detective"}))
            Assert.Equal(0, Update.Module1.Main({"U", "2.5.0"}))
            ' The option letter is case-sensitive, so "i" is reported as invalid, yet Main still
            ' returns 0.
            Assert.Equal(0, Update.Module1.Main(UpdArgs("i", Dir, "", "new")))
            Assert.Equal(3, Answer.Shown.Count)
            Assert.StartsWith("Error: Expected number of arguments not passsed to update procedure:2", Answer.Shown(0))
            Assert.EndsWith("The install/update will cancel.", Answer.Shown(0))
            Assert.EndsWith("The uninstall will continue.", Answer.Shown(1))
            Assert.Equal("Error: Invalid option:i", Answer.Shown(2))
        End Using
        ' None of the rejected runs may touch the existing settings.
        Assert.True(File.Exists("Settings.inf"))
    End Sub
End Class
