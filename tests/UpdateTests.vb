Public Class UpdateTests
    <Fact>
    Sub InstallNewWritesDefaultSettings()
        Dim Dir As String = NewWorkDir()
        Assert.Equal(0, Update.Module1.Main(UpdArgs("I", Dir, "", "new")))
        Dim Lines As String() = File.ReadAllLines(Path.Combine(Dir, "Settings.inf"))
        Assert.Equal("""ProductRel""=""2.5.0000""", Lines(0))
        Assert.Contains("""MaxLargeFiles""=""100""", Lines)
        Assert.Contains("""TempPW""=""<temp-password>""", Lines)
        Assert.StartsWith("""PiePalette""=""""""Red"""",""""LawnGreen""""", Lines(5))
        Assert.StartsWith("""Legend""=""""""5"""",""""Red"""",""""1"""",""""GB""""", Lines(6))
    End Sub
End Class
