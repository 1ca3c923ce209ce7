Public Class FormLegend

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FormLegend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ImgList and ImgArr are rebuilt when the legend changes, so they are read each time.
        SetLvlImage(lblL01, pbL01, ImgList, ImgArr, 0)
        SetLvlImage(lblL02, pbL02, ImgList, ImgArr, 1)
        SetLvlImage(lblL03, pbL03, ImgList, ImgArr, 2)
        SetLvlImage(lblL04, pbL04, ImgList, ImgArr, 3)
        SetLvlImage(lblL05, pbL05, ImgList, ImgArr, 4)
        pbErr.Image = ImgList.Images(ImgSizeErrOff)
    End Sub

End Class
