Imports System.IO
Imports NPOI.HSSF.UserModel

Public Class ImportExportTests

    ''' <summary>
    ''' Writes the lines into a file of that name in the Desktop folder, replacing any earlier one,
    ''' and returns the full path for Choose to pick.
    ''' </summary>
    Private Shared Function WriteCsv(ByVal name As String, ByVal ParamArray lines() As String) As String
        Dim file As String = Path.Combine(Desktop, name)
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ' インポート with a file: the rows shown, then the result of インポート, answered by the given windows
    Private Shared Function Import(ByVal dlg As dlgSetup, ByVal file As String, ByVal ParamArray answers() As Action(Of Form)) As DataTable
        Dim shown As DataTable = Nothing
        Run(Sub() dlg.btnImport.PerformClick(),
            Choose(file),
            Sub(f)
                Dim imp As dlgImport = CType(f, dlgImport)
                ' Copied while the window is open and before its import button is pressed, so the
                ' columns and rows returned are the ones first shown.
                shown = CType(imp.dgvView.DataSource, DataTable).Copy()
                ' The nested Run presses the window's own import button; the given answers handle
                ' what follows, such as the count message or the error list.
                Run(Sub() imp.btnImport.PerformClick(), answers)
            End Sub)
        Return shown
    End Function

    Private Shared Function ReadSheet(ByVal file As String) As String()()
        Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
            ' Rows are read by index from 0 up to the count present, which holds only for a sheet
            ' written without gaps; every cell is read as a string, so rates compare as currency
            ' text.
            Dim sheet = New HSSFWorkbook(fs).GetSheet("Sheet1")
            Return Enumerable.Range(0, sheet.PhysicalNumberOfRows).Select(
                Function(i) sheet.GetRow(i).Cells.Select(Function(c) c.StringCellValue).ToArray()).ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Each new customer, size or region gets one rate row per pairing with the others, which the
    ''' counts below trace.
    ''' </summary>
    <Fact>
    Public Sub CsvOfEachCategoryImportsWithRateRowsAndShowsInTheGrid()
        Using dlg As dlgSetup = OpenSetup("顧客")
            ' The quoted field keeps its comma, so both lines give two fields and two customers
            ' join the two seeded ones.
            Dim shown As DataTable = Import(dlg, WriteCsv("customers.csv", "00003,鈴木商店", "00004,""田中,商会"""), Press(DialogResult.OK))
            Assert.Equal({"顧客CD", "顧客"}, shown.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
            Assert.Equal("2 件の顧客をインポートしました。", Messages.Last())
            Assert.Equal({"山田商店", "佐藤商事", "鈴木商店", "田中,商会"}, Column(dlg.dgvView, "顧客"))
            ' A new customer gets a rate row for each of 2 sizes and 2 regions: 2 × 2 = 4.
            Assert.Equal(4, Count("料金マスタ", "顧客ID = 4"))
            Assert.False(File.Exists(Path.Combine(Desktop, "schema.ini")))

            dlg.cbCategory.Text = "サイズ"
            ' A schema.ini already on the desktop, with a section for another file only, must come
            ' through the import unchanged.
            Dim ownSchema As String = "[other.csv]" & vbCrLf & "ColNameHeader=True" & vbCrLf
            File.WriteAllText(Path.Combine(Desktop, "schema.ini"), ownSchema)
            Import(dlg, WriteCsv("sizes.csv", "C4"), Press(DialogResult.OK))
            ' The third size meets 4 customers and 2 regions, 4 × 2 = 8 rows; the third region
            ' below meets 4 customers and now 3 sizes, 4 × 3 = 12.
            Assert.Equal(4 * 2, Count("料金マスタ", "サイズID = 3"))
            Assert.Equal(ownSchema, File.ReadAllText(Path.Combine(Desktop, "schema.ini")))
            dlg.cbCategory.Text = "地域"
            Import(dlg, WriteCsv("regions.csv", "名古屋"), Press(DialogResult.OK))
            Assert.Equal(4 * 3, Count("料金マスタ", "地域ID = 3"))

            dlg.cbCategory.Text = "料金"
            Import(dlg, WriteCsv("rates.csv", "佐藤商事,C4,名古屋,500", "佐藤商事,A4,東京,150"), Press(DialogResult.OK))
            Assert.Equal("2 件の料金をインポートしました。", Messages.Last())
            Assert.Equal(1, Count("料金マスタ", "顧客ID = 2 AND サイズID = 3 AND 地域ID = 3 AND 料金 = 500"))
            Assert.Equal(1, Count("料金マスタ", "顧客ID = 2 AND サイズID = 1 AND 地域ID = 1 AND 料金 = 150"))
            ' The grid still shows only the picked customer's rates.
            Assert.Equal("00001", dlg.txtCustomerCD.Text)
            ' Customer 1 now has a rate for each of 3 sizes and 3 regions, 9 rows in all.
            Assert.Equal(Enumerable.Repeat(1, 3 * 3).ToArray(), dlg.dgvView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("顧客ID").Value)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ALineOfSpacesEndsTheRowsAsAnEmptyLineDoes()
        Using dlg As dlgSetup = OpenSetup("サイズ")
            ' Of XL, a line of spaces and XS, only XL is counted and added, so reading stops at
            ' the blank line.
            Import(dlg, WriteCsv("sizes.csv", "XL", "   ", "XS"), Press(DialogResult.OK))
            Assert.Equal("1 件のサイズをインポートしました。", Messages.Single())
            Assert.Equal({"A4", "B5", "XL"}, Column(dlg.dgvView, "サイズ"))
        End Using
    End Sub

    <Fact>
    Public Sub RateNamesMatchWithoutRegardToCase()
        Using dlg As dlgSetup = OpenSetup("料金")
            ' The stored names become mixed case and the CSV gives them in another case, yet the
            ' line still finds IDs 1, 1 and 1.
            Execute("UPDATE 顧客マスタ SET 顧客 = 'Beta' WHERE 顧客ID = 1")
            Execute("UPDATE サイズマスタ SET サイズ = 'S' WHERE サイズID = 1")
            Execute("UPDATE 地域マスタ SET 地域 = 'East' WHERE 地域ID = 1")
            Import(dlg, WriteCsv("rates.csv", "beta,s,EAST,777"), Press(DialogResult.OK))
            Assert.Equal(1, Count("料金マスタ", "顧客ID = 1 AND サイズID = 1 AND 地域ID = 1 AND 料金 = 777"))
        End Using
    End Sub

    <Fact>
    Public Sub ARateTheLongColumnCannotHoldIsRefusedAndTheProgramStillStarts()
        Using dlg As dlgSetup = OpenSetup("料金")
            Dim refused As Exception = Nothing
            ' 99999999999 is beyond 2147483647, the largest Int32 that a Jet Long column holds;
            ' the thrown exception is kept and the window cancelled.
            Run(Sub() dlg.btnImport.PerformClick(),
                Choose(WriteCsv("rates.csv", "山田商店,A4,東京,99999999999")),
                Sub(f)
                    refused = Record.Exception(Sub() CType(f, dlgImport).btnImport.PerformClick())
                    CType(f, dlgImport).btnCancel.PerformClick()
                End Sub)
            Assert.NotNull(refused)
        End Using
        ' A fresh main window afterwards still reads the first customer's four rates unchanged.
        Using main As frmMain = StartMain()
            main.txtCustomerCD.Text = "00001"
            Assert.Equal({110, 120, 210, 220}, main.dgvView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("料金").Value)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub MistakesAreListedAndNothingIsWritten()
        Using dlg As dlgSetup = OpenSetup("顧客")
            Dim errors As String()() = Nothing
            ' Reads the error list as place and message pairs and closes it with OK; each Import
            ' below replaces errors.
            Dim listErrors As Action(Of Form) =
                Sub(f)
                    Dim list As dlgSelectObject = CType(f, dlgSelectObject)
                    errors = list.dgvView.Rows.Cast(Of DataGridViewRow).Select(Function(r) {CStr(r.Cells(0).Value), CStr(r.Cells(1).Value)}).ToArray()
                    list.btnOK.PerformClick()
                End Sub
            Import(dlg, WriteCsv("bad.csv", "0001,山田'", ",名前", "0000a,x", "", "1,'"), listErrors)
            Assert.Equal({
                ({"1行目", "顧客CD は5文字で入力してください。"}),
                ({"1行目", "シングルクォーテーション（'）は入力はできません。"}),
                ({"2行目", "顧客CD は必須入力項目です。"}),
                ({"3行目", "顧客CD は半角数字で入力してください。"})}, errors)

            ' Only the 256-character name, one over 255, is listed: with a line failing a field
            ' check, the repeated 00007 and the registered name are not listed here.
            Import(dlg, WriteCsv("dup.csv", "00007,新顧客", "00007,佐藤商事", "00001," & New String("x"c, 256)), listErrors)
            Assert.Equal({
                ({"3行目", "顧客 は255文字以内で入力してください。"})}, errors)
            Import(dlg, WriteCsv("dup2.csv", "00007,新顧客", "00007,佐藤商事"), listErrors)
            Assert.Equal({
                ({"1行目", "顧客CD が 2 行目と重複しています。"}),
                ({"2行目", "顧客CD が 1 行目と重複しています。"}),
                ({"2行目", "顧客 佐藤商事 は既に登録されています。"})}, errors)

            dlg.cbCategory.Text = "料金"
            Import(dlg, WriteCsv("rates.csv", "鈴木商店,A4,東京,100", "山田商店,A3,札幌,100"), listErrors)
            Assert.Equal({
                ({"1行目", "顧客が登録されていません。"}),
                ({"2行目", "サイズが登録されていません。"}),
                ({"2行目", "地域が登録されていません。"})}, errors)
            Import(dlg, WriteCsv("rates2.csv", "山田商店,A4,東京,100", "山田商店,B5,東京,abc"), listErrors)
            Assert.Equal({
                ({"2行目", "料金 は半角数字で入力してください。"})}, errors)

            Assert.Equal(2, Count("顧客マスタ", ""))
            Assert.Equal(0, Count("料金マスタ", "料金 = 100"))
        End Using
    End Sub

    <Fact>
    Public Sub AFileNameThatIsNotHalfWidthAlphanumericOrAFileThatCannotBeReadIsRefusedAndCancelImportsNothing()
        Using dlg As dlgSetup = OpenSetup("顧客")
            ' A file name in other than half-width letters and digits is refused by a message
            ' before any import window opens.
            Run(Sub() dlg.btnImport.PerformClick(), Choose(WriteCsv("顧客.csv", "00003,鈴木商店")), Press(DialogResult.OK))
            Assert.Equal("インポートするファイルは、ファイル名が半角英数字である必要があります。", Messages.Single())

            File.WriteAllText(Path.Combine(Desktop, "schema.ini"), "[other.csv]")
            ' An unclosed quote leaves the file unreadable, giving the second message, and the
            ' schema.ini placed before stays as written.
            Run(Sub() dlg.btnImport.PerformClick(), Choose(WriteCsv("broken.csv", "00003,""鈴木商店")), Press(DialogResult.OK))
            Assert.Equal(2, Messages.Count)
            Assert.Equal("[other.csv]", File.ReadAllText(Path.Combine(Desktop, "schema.ini")))

            Run(Sub() dlg.btnImport.PerformClick(), Choose(WriteCsv("customers.csv", "00003,鈴木商店")),
                Sub(f) CType(f, dlgImport).btnCancel.PerformClick())
            Assert.Equal(2, Count("顧客マスタ", ""))
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesTheShownGridToTheDesktopAndOverwritesOnlyAfterAsking()
        Using dlg As dlgSetup = OpenSetup("料金")
            Dim file As String = Path.Combine(Desktop, "料金リスト(山田商店)" & Now.ToString("yyMMdd") & ".xls")
            Run(Sub() dlg.btnExport.PerformClick(), Press(DialogResult.OK), Press(DialogResult.OK))
            Assert.Equal({"サイズ", "地域", "料金"}, ReadSheet(file)(0))
            ' The rate is written as the current culture's currency text; the header and 4 rates
            ' make 5 rows.
            Assert.Equal({"A4", "東京", 110.ToString("c")}, ReadSheet(file)(1))
            Assert.Equal(5, ReadSheet(file).Length)

            dlg.cbCustomerName.SelectedIndex = 1
            dlg.txtCustomerCD.Text = "00001"
            Edit(dlg.dgvView, 0, "料金", "99")
            ' The file now exists, so the export asks to overwrite; Cancel keeps the old rate of
            ' 110.
            Run(Sub() dlg.btnExport.PerformClick(), Press(DialogResult.OK), Press(DialogResult.Cancel))
            Assert.Equal("料金リスト(山田商店)" & Now.ToString("yyMMdd") & ".xls は既に存在します。上書きしますか？", Messages.Last())
            Assert.Equal(110.ToString("c"), ReadSheet(file)(1)(2))
            ' Answering the question with OK overwrites the file, so the edited 99 is written.
            Run(Sub() dlg.btnExport.PerformClick(), Press(DialogResult.OK), Press(DialogResult.OK), Press(DialogResult.OK))
            Assert.Equal(99.ToString("c"), ReadSheet(file)(1)(2))

            ' An unknown code picks no customer: the file is named with an empty customer.
            dlg.txtCustomerCD.Text = "99999"
            Run(Sub() dlg.btnExport.PerformClick(), Press(DialogResult.OK), Press(DialogResult.OK))
            ' With no customer picked the grid shows no rates, so the sheet has only its header
            ' row.
            Assert.Equal({({"サイズ", "地域", "料金"})}, ReadSheet(Path.Combine(Desktop, "料金リスト()" & Now.ToString("yyMMdd") & ".xls")))
        End Using
    End Sub

    <Fact>
    Public Sub ErrorListExportsItsRows()
        Dim table As New DataTable
        table.Columns.Add("エラー箇所")
        table.Columns.Add("エラー内容")
        table.Rows.Add("1行目", "顧客 は必須入力項目です。")
        ClearProfile()
        ' Given only a table, the list exports its rows to a file named インポートエラー with today's
        ' date.
        Using list As New dlgSelectObject(table)
            list.Show()
            Run(Sub() list.btnExport.PerformClick(), Press(DialogResult.OK), Press(DialogResult.OK))
            Assert.Equal({({"エラー箇所", "エラー内容"}), ({"1行目", "顧客 は必須入力項目です。"})},
                         ReadSheet(Path.Combine(Desktop, "インポートエラー" & Now.ToString("yyMMdd") & ".xls")))
        End Using
    End Sub

    <Fact>
    Public Sub SelectionModeHandsBackTheChosenRowAndRefusesToCloseWithoutOne()
        Dim table As New DataTable
        table.Columns.Add("顧客ID", GetType(Integer))
        table.Columns.Add("顧客")
        table.Rows.Add(1, "山田商店")
        table.Rows.Add(2, "佐藤商事")
        ClearProfile()
        Using list As New dlgSelectObject(table, "顧客を選んでください。", "顧客")
            list.Show()
            list.dgvView.CurrentCell = Nothing
            ' With no current cell, OK shows a message and the list stays open with no row chosen.
            Run(Sub() list.btnOK.PerformClick(), Press(DialogResult.OK))
            Assert.True(list.Visible)
            Assert.Null(list.SelectRow)
            list.dgvView.CurrentCell = list.dgvView.Rows(1).Cells("顧客")
            list.btnOK.PerformClick()
            Assert.False(list.Visible)
            ' SelectRow is the table's own row under the current cell, not a copy.
            Assert.Same(table.Rows(1), list.SelectRow)
        End Using
        Assert.Equal("適用する対象を選択してください。", Messages.Single())
    End Sub

End Class
