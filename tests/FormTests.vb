Public Class FormTests
    <Fact>
    Sub MainWindowIsCreatedWithItsResources()
        Using Frm As New DiskDet.Form1
            Assert.NotNull(Frm.Icon)
            Assert.Equal("QUAVABEX Disk Space Detective", Frm.Text)
        End Using
    End Sub
End Class
