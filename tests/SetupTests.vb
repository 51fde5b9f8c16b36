''' <summary>
''' Exercises the master setup dialog over a seeded database of two customers, two sizes, two
''' regions and one rate for each of their eight pairings, where a rate is サイズID * 100 + 地域ID * 10.
''' Each test opens the dialog on a category through OpenSetup. It then drives the grid, combo boxes
''' and buttons, and checks both the grid and the stored tables through Count. Steps that open
''' message boxes go through Run with one Press per expected box, so a missing or extra box fails
''' the test, and the box texts collect in Messages.
''' </summary>
Public Class SetupTests

    <Fact>
    Public Sub CategoriesListTheirTablesAndRatesOneCustomerAtATime()
        Using dlg As dlgSetup = OpenSetup("顧客")
            Assert.Equal({"山田商店", "佐藤商事"}, Column(dlg.dgvView, "顧客"))
            dlg.cbCategory.Text = "サイズ"
            Assert.Equal({"A4", "B5"}, Column(dlg.dgvView, "サイズ"))
            dlg.cbCategory.Text = "地域"
            Assert.Equal({"東京", "大阪"}, Column(dlg.dgvView, "地域"))
            ' The customer panel belongs to the rate category only, so the name categories keep it
            ' hidden.
            Assert.False(dlg.pnlCustomer.Visible)

            dlg.cbCategory.Text = "料金"
            Assert.True(dlg.pnlCustomer.Visible)
            ' Switching to 料金 selects the first customer, so its code fills the box and its four
            ' rates show: A4 gives 110 and 120 for regions 1 and 2, and B5 gives 210 and 220.
            Assert.Equal("00001", dlg.txtCustomerCD.Text)
            Assert.Equal({110, 120, 210, 220}, Column(dlg.dgvView, "料金"))
            dlg.cbCustomerName.SelectedIndex = 1
            Assert.Equal("00002", dlg.txtCustomerCD.Text)
            ' Picking the second name moves the code and reloads the grid with only that
            ' customer's rates.
            Assert.Equal({2, 2, 2, 2}, Column(dlg.dgvView, "顧客ID"))
            dlg.txtCustomerCD.Text = "0000"
            ' Four digits match no code, so no name is selected and no rates are shown.
            Assert.Equal(-1, dlg.cbCustomerName.SelectedIndex)
            Assert.Equal(0, dlg.dgvView.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AddMakesANewMasterWithARateRowForEveryPairingOfTheOtherTwo()
        Using dlg As dlgSetup = OpenSetup("顧客")
            ' A new customer gets the next ID and code, a default name, and one rate for each of
            ' the 2 sizes × 2 regions.
            dlg.btnAdd.PerformClick()
            Assert.Equal({"00001", "00002", "00003"}, Column(dlg.dgvView, "顧客CD"))
            Assert.Equal(1, Count("顧客マスタ", "顧客ID = 3 AND 顧客CD = '00003' AND 顧客 = '新しい顧客1'"))
            Assert.Equal(4, Count("料金マスタ", "顧客ID = 3"))

            dlg.cbCategory.Text = "サイズ"
            dlg.btnAdd.PerformClick()
            dlg.btnAdd.PerformClick()
            Assert.Equal({"A4", "B5", "新しいサイズ1", "新しいサイズ2"}, Column(dlg.dgvView, "サイズ"))
            ' The second new size has ID 4 and pairs with 3 customers × 2 regions, giving 6 rates.
            Assert.Equal(6, Count("料金マスタ", "サイズID = 4"))

            dlg.cbCategory.Text = "地域"
            dlg.btnAdd.PerformClick()
            ' The new region pairs with 3 customers × 4 sizes, after which the table holds every
            ' pairing: 3 × 4 × 3 = 36.
            Assert.Equal(12, Count("料金マスタ", "地域ID = 3"))
            Assert.Equal(3 * 4 * 3, Count("料金マスタ", ""))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAsksThenRemovesTheRowAndItsRates()
        Using dlg As dlgSetup = OpenSetup("顧客")
            dlg.dgvView.CurrentCell = dlg.dgvView.Rows(1).Cells("顧客")
            Run(Sub() dlg.btnDelete.PerformClick(), Press(DialogResult.Cancel))
            Assert.Equal("顧客 佐藤商事 を削除します。", Messages.Single())
            Assert.Equal(2, dlg.dgvView.Rows.Count)

            Run(Sub() dlg.btnDelete.PerformClick(), Press(DialogResult.OK))
            Assert.Equal({"山田商店"}, Column(dlg.dgvView, "顧客"))
            Assert.Equal(0, Count("顧客マスタ", "顧客ID = 2"))
            Assert.Equal(0, Count("料金マスタ", "顧客ID = 2"))
            ' Removing the second customer takes its four rates, leaving the first customer's four
            ' of the original eight.
            Assert.Equal(4, Count("料金マスタ", ""))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteTakesTheRowPickedByItsHeader()
        Using dlg As dlgSetup = OpenSetup("サイズ")
            Dim grid As DataGridView = dlg.dgvView
            ' Column -1 is the row header of row 1. The grid has no click method to call, so
            ' Control's protected mouse handlers are invoked at the header's centre in the order a
            ' real click raises them.
            Dim header = grid.GetCellDisplayRectangle(-1, 1, False)
            Dim click As New MouseEventArgs(MouseButtons.Left, 1, header.X + header.Width \ 2, header.Y + header.Height \ 2, 0)
            For Each name As String In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
                GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {click})
            Next
            Run(Sub() dlg.btnDelete.PerformClick(), Press(DialogResult.OK))
            Assert.Equal("サイズ B5 を削除します。", Messages.Single())
            Assert.Equal({"A4"}, Column(grid, "サイズ"))
            Assert.Equal(0, Count("サイズマスタ", "サイズ = 'B5'"))
        End Using
    End Sub

    <Fact>
    Public Sub CustomerCodeMustBeFiveDigitsAndUnique()
        Using dlg As dlgSetup = OpenSetup("顧客")
            ' Each refused value opens one message box answered with OK, and Run fails if that box
            ' does not appear.
            Edit(dlg.dgvView, 0, "顧客CD", "123", Press(DialogResult.OK))
            Edit(dlg.dgvView, 0, "顧客CD", "0000a", Press(DialogResult.OK))
            Edit(dlg.dgvView, 0, "顧客CD", "00002", Press(DialogResult.OK))
            Assert.Equal({"顧客CDは5桁の半角数字で入力してください。", "顧客CDは5桁の半角数字で入力してください。", "00002 は既に登録されています。"}, Messages)
            Assert.True(dlg.dgvView.IsCurrentCellInEditMode)
            Assert.Equal(1, Count("顧客マスタ", "顧客CD = '00001'"))

            ' With no answers given, any message box would fail the step, so a valid unused code
            ' must be saved silently.
            Edit(dlg.dgvView, 0, "顧客CD", "00009")
            Assert.Equal(1, Count("顧客マスタ", "顧客ID = 1 AND 顧客CD = '00009'"))
        End Using
    End Sub

    <Fact>
    Public Sub NamesAreRequiredAtMost255CharactersWithoutQuoteAndUnique()
        Using dlg As dlgSetup = OpenSetup("顧客")
            dlg.cbCategory.Text = "地域"
            Edit(dlg.dgvView, 0, "地域", "", Press(DialogResult.OK))
            ' 256 characters is one past the limit; 255 is accepted further down.
            Edit(dlg.dgvView, 0, "地域", New String("あ"c, 256), Press(DialogResult.OK))
            Edit(dlg.dgvView, 0, "地域", "東'京", Press(DialogResult.OK))
            Edit(dlg.dgvView, 0, "地域", "大阪", Press(DialogResult.OK))
            Assert.Equal({"地域 は必須入力項目です。", "地域 は255文字以内で入力してください。", "シングルクォーテーション（'）は入力はできません。", "大阪 は既に登録されています。"}, Messages)
            Assert.Equal(1, Count("地域マスタ", "地域ID = 1 AND 地域 = '東京'"))

            Edit(dlg.dgvView, 0, "地域", New String("あ"c, 255))
            Assert.Equal(1, Count("地域マスタ", "地域ID = 1 AND 地域 = '" & New String("あ"c, 255) & "'"))
        End Using
    End Sub

    <Fact>
    Public Sub RateMustBeHalfWidthDigits()
        Using dlg As dlgSetup = OpenSetup("顧客")
            dlg.cbCategory.Text = "料金"
            ' The letter O among the digits makes the value refused.
            Edit(dlg.dgvView, 0, "料金", "1O0", Press(DialogResult.OK))
            Assert.Equal("料金は半角数字で入力してください。", Messages.Single())
            Assert.Equal(1, Count("料金マスタ", "料金ID = 1 AND 料金 = 110"))

            Edit(dlg.dgvView, 0, "料金", "150")
            Assert.Equal(1, Count("料金マスタ", "料金ID = 1 AND 料金 = 150"))
        End Using
    End Sub

End Class
