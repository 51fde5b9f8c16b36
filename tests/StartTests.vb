Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Public Class StartTests

    <Fact>
    Public Sub FirstStartWritesSettingsAndCopiesTheDatabaseLaterStartsKeepThem()
        ' ClearProfile leaves no settings or database, so this is the program's first start on the
        ' profile, and StartMain gets past the licence dialog with 試用.
        ClearProfile()
        Using main As frmMain = StartMain()
            Assert.True(main.Visible)
            Assert.Equal("メール便計算システム", main.Text)
            Assert.True(File.Exists(Settings.GetSettingPath()))
            Assert.True(File.Exists(DataFile))
            ' The masters are still empty, so the size list holds a single item; after the inserts
            ' below it also lists A4.
            Assert.Equal(1, main.cbMailSize.Items.Count)
        End Using
        Execute("INSERT INTO 顧客マスタ (顧客CD, 顧客) VALUES ('00001', '山田商店')")
        Execute("INSERT INTO サイズマスタ (サイズ) VALUES ('A4')")
        Execute("INSERT INTO 地域マスタ (地域) VALUES ('東京')")
        Execute("INSERT INTO 料金マスタ (顧客ID, サイズID, 地域ID, 料金) VALUES (1, 1, 1, 160)")

        ' Dropping the shared instance makes the next start read the settings file again, as a new
        ' process would.
        Settings.Instance = Nothing
        Using main As frmMain = StartMain()
            Assert.Equal("00001 山田商店", main.lbCustomerName.Text)
            Assert.Equal({"すべて", "A4"}, main.cbMailSize.Items.Cast(Of Object).ToArray())
            Assert.Equal(1, main.dgvView.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsOfAnotherSoftwareAreReplaced()
        ClearProfile()
        Using main As frmMain = StartMain()
        End Using
        ' A saved file with another software ID and user is not kept: the next start writes the
        ' program's own ID back and clears the user.
        Settings.Instance.SoftwareID = 99
        Settings.Instance.UserID = "other"
        Settings.SaveToBinaryFile()

        Settings.Instance = Nothing
        Using main As frmMain = StartMain()
        End Using
        ' Loading the file rather than trusting Instance checks what the start wrote to disk.
        Settings.LoadFromBinaryFile()
        Assert.Equal(24, Settings.Instance.SoftwareID)
        Assert.Equal("", Settings.Instance.UserID)
    End Sub

    <Fact>
    Public Sub KeyCheckRefusesAnEmptyAndAWrongKey()
        ' A user with no key, a key that decodes from Base64 but does not fit, and text that is
        ' not Base64 are each refused.
        Settings.Instance = New Settings With {.UserID = "user"}
        Assert.False(KeyCheck("U"))
        Settings.Instance.UserKey = Convert.ToBase64String(New Byte(127) {})
        Assert.False(KeyCheck("U"))
        Settings.Instance.UserKey = "not a key"
        Assert.False(KeyCheck("U"))
    End Sub

    <Fact>
    Public Sub LicenceDialogRegistersOnlyAFittingKeyAndCancelEndsTheProgram()
        ClearProfile()
        Dim main As New frmMain
        ' The answer runs while the licence dialog is open, and its inner Run nests one level
        ' deeper, so the outer timer leaves the message box to the inner one.
        Run(Sub() main.Show(),
            Sub(f)
                Dim dlg As dlgLicenceKey = CType(f, dlgLicenceKey)
                dlg.txtUserID.Text = "user"
                dlg.txtUserKey.Text = Convert.ToBase64String(New Byte(127) {})
                Run(Sub() dlg.btnRegister.PerformClick(), Press(DialogResult.OK))
                ' A refused key leaves DialogResult at None, so the dialog stays open until
                ' cancelled, and cancelling it disposes the main form.
                Assert.Equal(DialogResult.None, dlg.DialogResult)
                dlg.btnCancel.PerformClick()
            End Sub)
        Assert.Equal("ユーザーIDとライセンスキーを確認してください。", Messages.Single())
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub TrialRefusesOnceItIsOver()
        ClearProfile()
        ' With no trial time left, the label shows 0 days and 試用 brings a message instead of
        ' closing the dialog.
        Settings.Instance.TrialTime = 0
        Dim main As New frmMain
        Run(Sub() main.Show(),
            Sub(f)
                Dim dlg As dlgLicenceKey = CType(f, dlgLicenceKey)
                Assert.Equal("試用期間の残り日数: 0 日", dlg.lblTrial.Text)
                Run(Sub() dlg.btnTrial.PerformClick(), Press(DialogResult.OK))
                Assert.Equal(DialogResult.None, dlg.DialogResult)
                dlg.btnCancel.PerformClick()
            End Sub)
        Assert.Equal("試用期間は終了しました。ライセンスキーを登録してください。", Messages.Single())
    End Sub

    <Fact>
    Public Sub AboutShowsProductVersionAndCopyright()
        ClearProfile()
        Using main As frmMain = StartMain()
            Run(Sub() main.btnAbout.PerformClick(),
                Sub(f)
                    Dim dlg As dlgAbout = CType(f, dlgAbout)
                    Assert.Equal("メール便計算システム", dlg.lblProductName.Text)
                    Assert.Equal("バージョン 1.0.0.0", dlg.lblVersion.Text)
                    Assert.Contains("メール便計算システム", dlg.lblCopyright.Text)
                    Assert.NotNull(dlg.picTitle.Image)
                    dlg.btnOK.PerformClick()
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsKeepEveryPropertyInBothFormats()
        ClearProfile()
        ' The same Settings object goes through a binary round trip and then an XML one.
        strDataPath = Path.GetTempPath()
        Dim saved As New Settings With {.UserID = "u", .UserKey = "k", .ExpandedID = "e", .ExpandedKey = "ek",
            .ExpandedFlag = True, .SharewareFlag = False, .SoftwareID = 7, .URL = "http://localhost/", .TrialTime = 5}
        For Each format As Integer In {0, 1}
            Settings.Instance = saved
            If format = 0 Then Settings.SaveToBinaryFile() Else Settings.SaveToXmlFile()
            Settings.Instance = Nothing
            If format = 0 Then Settings.LoadFromBinaryFile() Else Settings.LoadFromXmlFile()
            Dim loaded As Settings = Settings.Instance
            ' A distinct object shows the values were read from the file rather than reused from
            ' the saved instance.
            Assert.NotSame(saved, loaded)
            ' Every public property without index parameters is compared, except the shared
            ' Instance itself.
            For Each p As Reflection.PropertyInfo In GetType(Settings).GetProperties().Where(Function(x) x.GetIndexParameters().Length = 0 AndAlso x.Name <> "Instance")
                Assert.Equal(p.GetValue(saved), p.GetValue(loaded))
            Next
        Next
    End Sub

    <Fact>
    Public Sub BinaryLoadRefusesAnotherType()
        strDataPath = Path.GetTempPath()
        Using fs As New FileStream(Settings.GetSettingPath(), FileMode.Create)
            ' The settings path now holds a valid serialized stream of another type.
            Call New BinaryFormatter().Serialize(fs, New Collections.ArrayList())
        End Using
        Dim before As Settings = Settings.Instance
        Assert.Throws(Of SerializationException)(Sub() Settings.LoadFromBinaryFile())
        ' The failed load must leave the current instance in place.
        Assert.Same(before, Settings.Instance)
    End Sub

End Class
