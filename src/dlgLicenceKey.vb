Imports System.IO

Public Class dlgLicenceKey

    ' 試用期間の残り日数
    Private Function GetTrialDays() As Integer
        ' The trial runs Settings.TrialTime days from the day the settings file was first written.
        Dim firstDay As Date = File.GetCreationTime(Settings.GetSettingPath()).Date
        ' Days left are TrialTime minus whole days since the settings file's creation date; with
        ' TrialTime 30 and a file made 31 days ago this gives -1, which the load shows as 0.
        Return Settings.Instance.TrialTime - (Today - firstDay).Days
    End Function

    Private Sub dlgLicenceKey_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtUserID.Text = Settings.Instance.UserID
        txtUserKey.Text = Settings.Instance.UserKey
        lblTrial.Text = "試用期間の残り日数: " & Math.Max(GetTrialDays(), 0) & " 日"

    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click

        ' ライセンスキーの確認
        Settings.Instance.UserID = txtUserID.Text
        Settings.Instance.UserKey = txtUserKey.Text
        ' The typed ID and key are set in the settings before the check and stay there when it
        ' fails; the settings file is written only after it passes.
        If KeyCheck("U") = False Then
            MessageBox.Show("ユーザーIDとライセンスキーを確認してください。", "登録エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' 設定ファイルに保存
        Settings.SaveToBinaryFile()
        DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btnTrial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrial.Click

        ' Zero counts as ended, so the last usable day is the one where 1 day is left.
        If GetTrialDays() <= 0 Then
            MessageBox.Show("試用期間は終了しました。ライセンスキーを登録してください。", "試用", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        DialogResult = Windows.Forms.DialogResult.OK

    End Sub

End Class
