' Shows the files held in LargeFileArr as a three-column list of name, directory and size, with an
' icon per row set by SetImageLV. Sorting is shared between the form and the nested comparer:
' CheckAscDsc updates HoldColumn and HoldMult on frmLargeFiles, and Compare reads HoldMult from
' there. So CheckAscDsc must run before each new comparer is assigned.
Imports DiskDetUtil

Public Class FormLargeFiles

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The sorted column as a one-based index, so it is the ListView column index plus one.
    ''' </summary>
    Public HoldColumn As Integer
    ''' <summary>
    ''' Sort direction: 1 for ascending, -1 for descending. Compare multiplies its result by this
    ''' value.
    ''' </summary>
    Public HoldMult As Integer

    Private Sub FormLargeFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetHelp()
        PanTop.Dock = DockStyle.Top
        lblMsg.Dock = DockStyle.Bottom
        PanLV.Dock = DockStyle.Fill
        LV1.Dock = DockStyle.Fill

        LV1.Columns.Clear()
        LV1.Dock = DockStyle.Fill
        LV1.Columns.Add("      Name", 200, HorizontalAlignment.Left)
        LV1.Columns.Add("Dir", 550, HorizontalAlignment.Left)
        LV1.Columns.Add("Size", 90, HorizontalAlignment.Right)
        LV1.View = View.Details
        LV1.LabelEdit = False
        LV1.AllowColumnReorder = True
        LV1.CheckBoxes = False
        LV1.FullRowSelect = True
        LV1.GridLines = False

        ' The control sent to the back last (lblMsg) docks first, then PanTop, and PanLV fills
        ' whatever space is left.
        PanLV.SendToBack()
        PanTop.SendToBack()
        lblMsg.SendToBack()

        ' Preset to the size column so that CheckAscDsc(2) finds a match: 2+1 = 3, and HoldMult
        ' flips from 1 to -1. The list therefore opens sorted by size, largest first.
        HoldColumn = 3
        HoldMult = 1
        CheckAscDsc(2)
        LV1.ListViewItemSorter = New ListViewItemComparer(2)
        ResizeLV()

        LV1.Items.Clear()
        LV1.SmallImageList = ImgList

        Dim x As Integer
        Dim tItem As ListViewItem
        Dim strSize As String

        If Not LargeFileArr Is Nothing Then
            For x = LBound(LargeFileArr) To UBound(LargeFileArr)
                tItem = New ListViewItem
                tItem.Text = " " & LargeFileArr(x).FileName
                tItem.SubItems.Add(LargeFileArr(x).DirName)
                ' Size is shown with digit grouping, such as 1234567 as "1,234,567". Compare
                ' converts this text back with CDec to sort the column numerically.
                strSize = Trim(Format(LargeFileArr(x).Size, "###,###,###,###,###,##0"))
                tItem.SubItems.Add(strSize)
                SetImageLV(tItem, LargeFileArr(x).Size)
                LV1.Items.Add(tItem)
            Next
        End If

    End Sub

    Private Sub SetHelp()
        HP1.HelpNamespace = "DiskDet.chm"
    End Sub
    Private Sub ResizeLV()
        Dim intSize As Integer

        If LV1.Columns.Count = 0 Then       'If no columns in LV just return
            Exit Sub
        End If

        ' Column 1 takes the space left over. For example, with a width of 900: 900 - 20 - 200 -
        ' 90 = 590. It never gets narrower than 100.
        intSize = LV1.Width - 20 - LV1.Columns(0).Width - LV1.Columns(2).Width
        If intSize < 100 Then intSize = 100
        LV1.Columns(1).Width = intSize

    End Sub

    Private Sub LV1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LV1.ColumnClick
        CheckAscDsc(e.Column)
        LV1.ListViewItemSorter = New ListViewItemComparer(e.Column)
    End Sub

    Private Sub CheckAscDsc(ByVal inCol As Integer)

        ' A click on a new column sorts it ascending, and a second click on the same column
        ' reverses the direction.
        If inCol + 1 <> frmLargeFiles.HoldColumn Then
            frmLargeFiles.HoldColumn = inCol + 1
            frmLargeFiles.HoldMult = 1
        Else
            frmLargeFiles.HoldMult = frmLargeFiles.HoldMult * -1
        End If

    End Sub

    Public Class ListViewItemComparer
        Implements IComparer

        Private col As Integer

        Public Sub New()
            col = 0
        End Sub

        Public Sub New(ByVal column As Integer)
            col = column
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim result As Integer
            ' For any column other than 0, 1 or 2, result stays 0, so items compare as equal.
            Select Case col
                Case 0, 1
                    result = String.Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text) * frmLargeFiles.HoldMult
                Case 2
                    result = Decimal.Compare(CDec(DirectCast(x, ListViewItem).SubItems(col).Text), CDec(DirectCast(y, ListViewItem).SubItems(col).Text)) * frmLargeFiles.HoldMult
            End Select
            Return result
        End Function
    End Class

End Class
