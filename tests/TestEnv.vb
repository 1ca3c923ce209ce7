Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: a temporary working folder with a Settings.inf, the installer's arguments, the
''' started main window, and a timer that answers the dialogs the program opens while a test runs.
''' </summary>
Friend Module TestEnv
    ''' <summary>A legend and a pie palette other than the defaults, as the Settings window builds them.</summary>
    Public Const CustomLegend As String = """5"",""Blue"",""2"",""GB"",""Orange"",""100"",""MB"",""Yellow"",""10"",""MB"",""Green"",""1"",""MB"",""White"",""0"",""bytes"""
    Public Const CustomPalette As String = """Navy"",""LawnGreen"",""Blue"",""Yellow"",""Purple"",""Cyan"",""Black"",""Brown"",""Green"",""Red"""

    ''' <summary>Makes a new temporary folder and makes it the working folder.</summary>
    Function NewWorkDir() As String
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "ddt" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Dir)
        Environment.CurrentDirectory = Dir
        Return Dir
    End Function

    ''' <summary>
    ''' Makes a new working folder and writes its Settings.inf with DiskDet's own WriteSetFile, as
    ''' the Settings window saves it; then clears what GetSettings reads back.
    ''' </summary>
    Function WriteSettings(ByVal TempPW As String, Optional ByVal Legend As String = CustomLegend) As String
        Dim Dir As String = NewWorkDir()
        SetProductRel = New DiskDetUtil.QUAVABEXVersion("2.5.0")
        SetRootDir = Dir
        SetMaxLargeFiles = 3
        SetProductKey = ""
        SetTempPW = TempPW
        SetPiePalette = CustomPalette
        SetLegend = Legend
        WriteSetFile()
        SetRootDir = Nothing : SetLegend = Nothing : SetPiePalette = Nothing : SetTempPW = Nothing
        ImgArr = Nothing : PiePalette = Nothing : strPiePalette = Nothing
        Return Dir
    End Function

    ''' <summary>
    ''' Starts the main window as the program does, on a Settings.inf that WriteSettings wrote,
    ''' answering the message boxes of the licence check, whose texts land in Boxes.
    ''' </summary>
    Function StartMain(ByVal TempPW As String, Optional ByRef Boxes As List(Of String) = Nothing) As Form1
        WriteSettings(TempPW)
        Dim Frm As New Form1
        Using Answer As New DialogAnswerer
            Frm.Show()
            Boxes = Answer.Shown
        End Using
        Return Frm
    End Function

    ''' <summary>Calls a private member, as the event it handles would.</summary>
    Function CallPrivate(ByVal Obj As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        Return Obj.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Obj, Args)
    End Function

    ''' <summary>Reads a private field.</summary>
    Function GetPrivate(ByVal Obj As Object, ByVal Name As String) As Object
        Return Obj.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Obj)
    End Function

    ''' <summary>Update.exe's ten arguments, with the folders quoted as the installer passes them.</summary>
    Function UpdArgs(ByVal UpdType As String, ByVal Dir As String, ByVal UpgradingCode As String, ByVal IsInstalledCode As String, _
                     Optional ByVal Rel As String = "2.5.0") As String()
        Return New String() {UpdType, Rel, "Disk Space Detective", "QUAVABEX", """" & Dir & "/win/""", _
                             """" & Dir & "/""", "x", UpgradingCode, "", IsInstalledCode}
    End Function

    ''' <summary>
    ''' While it lives, closes each message box (keeping its message in Shown), answers each file
    ''' dialog with FileName and each other common dialog with OK, and hands each other modal window
    ''' to OnWindow, then closes it if it is still open.
    ''' </summary>
    Friend Class DialogAnswerer
        Implements IDisposable
        Public Shown As New List(Of String)
        Public FileName As String
        Public OnWindow As Action(Of Form) = Sub(f) Shown.Add(String.Join(vbLf, {f.Text}.Concat(f.Controls.OfType(Of TextBox).Select(Function(t) t.Text))))
        Private WithEvents Tmr As New Timer With {.Interval = 50}
        Private ReadOnly Handling As New HashSet(Of Form)

        Sub New()
            Tmr.Start()
        End Sub

        Private Sub Tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr.Tick
            For Each Frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                If Not Frm.Modal OrElse Not Handling.Add(Frm) Then Continue For
                Dim Ctl As Control() = AllControls(Frm).ToArray()
                Select Case Frm.GetType().Name
                    Case "MessageBoxForm"
                        Shown.Add(Frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Frm))
                        Frm.Close()
                    Case "DialogForm"
                        Dim Name As ComboBox = Ctl.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                        If Name IsNot Nothing Then Name.Text = FileName
                        Ctl.OfType(Of Button).First(Function(b) {"Save", "Open", "OK"}.Contains(b.Text)).PerformClick()
                    Case Else
                        OnWindow(Frm)
                        If Frm.Visible Then Frm.Close()
                End Select
                If Frm.GetType().Name <> "MessageBoxForm" Then Handling.Remove(Frm)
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
