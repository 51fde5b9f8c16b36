Public Class dlgAbout

    Private Sub dlgAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 製品情報はアセンブリから取得
        picIcon.Image = My.Resources.AboutIcon
        picTitle.Image = My.Resources.Title
        lblProductName.Text = My.Application.Info.ProductName
        ' The version follows a fixed Japanese label and shows every part of the assembly's
        ' version, e.g. 1.0.0.0.
        lblVersion.Text = "バージョン " & My.Application.Info.Version.ToString()
        lblCopyright.Text = My.Application.Info.Copyright

    End Sub

End Class
