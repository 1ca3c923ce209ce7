Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: a temporary working folder, the installer's arguments, and a timer that answers
''' the dialogs the program opens while a test runs.
''' </summary>
Friend Module TestEnv
    ''' <summary>Makes a new temporary folder and makes it the working folder.</summary>
    Function NewWorkDir() As String
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "ddt" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Environment.CurrentDirectory = Dir
        Return Dir
    End Function

    ''' <summary>Update.exe's ten arguments, with the product folder quoted as the installer passes it.</summary>
    Function UpdArgs(ByVal UpdType As String, ByVal Dir As String, ByVal UpgradingCode As String, ByVal IsInstalledCode As String) As String()
        Return New String() {UpdType, "2.5.0", "Disk Space Detective", "QUAVABEX", """" & Dir & "/win/""", _
                             """" & Dir & "/""", "x", UpgradingCode, "", IsInstalledCode}
    End Function

    ''' <summary>
    ''' While it lives, closes each message box (keeping its text in Shown) and answers each file
    ''' dialog with FileName.
    ''' </summary>
    Friend Class DialogAnswerer
        Implements IDisposable
        Public Shown As New List(Of String)
        Public FileName As String
        Private WithEvents Tmr As New Timer With {.Interval = 50}

        Sub New()
            Tmr.Start()
        End Sub

        Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
            For Each Frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                Select Case Frm.GetType().Name
                    Case "MessageBoxForm"
                        Shown.Add(Frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Frm))
                        Frm.Close()
                    Case "DialogForm"
                        Dim Ctl As Control() = AllControls(Frm).ToArray()
                        Ctl.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox)).Text = FileName
                        Ctl.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
                End Select
            Next
        End Sub

        Private Function AllControls(ByVal Parent As Control) As IEnumerable(Of Control)
            Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) AllControls(c).Concat({c}))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Tmr.Stop()
            Tmr.Dispose()
        End Sub
    End Class
End Module
