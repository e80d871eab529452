Public Class frm_VersionInfor

    Private Sub frm_VersionInfor_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'IconImageという変数を宣言し空のアイコンを作る
        Dim IconImage As Bitmap = New Bitmap(32, 32)
        ' A PictureBox shows an Image, not an Icon, so the icon is painted into this 32x32 bitmap
        ' first.
        Dim g As Graphics = Graphics.FromImage(IconImage)

        'アプリ情報表示
        Label_Title.Text = My.Resources.MyResources.ReString_C4000Title
        Label_Copyright.Visible = True
        'アイコン描画
        g.DrawIcon(My.Resources.Resources.C4000_Utility, 0, 0)
        g.Dispose()
        'イメージ設定
        PictureBox1.Image = IconImage

        'バージョン情報表示
        Label_Version.Text = "Ver" + AppVersion

    End Sub

End Class
