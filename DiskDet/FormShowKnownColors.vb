''' <summary>
''' Fills the list with one row per entry of DetUtil.KnownColorList, showing each entry's name
''' beside its image in a new small image list.
''' </summary>
Public Class FormShowKnownColors

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FormShowKnownColors_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TColor As DiskDetUtil.KnownColorRec
        LV1.Items.Clear()
        LV1.SmallImageList = New ImageList
        For Each TColor In DetUtil.KnownColorList
            LV1.SmallImageList.Images.Add(TColor.Image)
            ' Count minus one is the index of the image added just above, so each row shows its
            ' own color's image.
            LV1.Items.Add(TColor.Name, LV1.SmallImageList.Images.Count - 1)
        Next
    End Sub

End Class
