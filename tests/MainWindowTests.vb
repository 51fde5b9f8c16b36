Imports System.IO

Public Class MainWindowTests

    ''' <summary>
    ''' The distinct customer IDs among the grid's rows, to show whose rates are listed.
    ''' </summary>
    Private Shared Function ShownIDs(ByVal main As frmMain) As Integer()
        Return main.dgvView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells("顧客ID").Value)).Distinct().ToArray()
    End Function

    <Fact>
    Public Sub CustomerCodeSelectsTheCustomerAndShowsItsRatesOnly()
        Seed()
        Using main As frmMain = StartMain()
            ' A known code picks its customer in the list, shown as code and name, and leaves only
            ' its 4 rates in the grid.
            main.txtCustomerCD.Text = "00002"
            Assert.Equal("00002 佐藤商事", main.lbCustomerName.Text)
            Assert.Equal(4, main.dgvView.Rows.Count)
            Assert.Equal({2}, ShownIDs(main))

            ' An unknown code leaves the list with no selection and the grid empty; so does
            ' clearing the box after a known code.
            main.txtCustomerCD.Text = "00009"
            Assert.Equal(-1, main.lbCustomerName.SelectedIndex)
            Assert.Equal(0, main.dgvView.Rows.Count)
            main.txtCustomerCD.Text = "00002"
            main.txtCustomerCD.Text = ""
            Assert.Equal(0, main.dgvView.Rows.Count)

            ' Picking in the list writes the customer's code back into the box.
            main.lbCustomerName.SelectedIndex = 0
            Assert.Equal("00001", main.txtCustomerCD.Text)
            Assert.Equal({1}, ShownIDs(main))
        End Using
    End Sub

    <Fact>
    Public Sub SizeBoxNarrowsTheRatesToOneSizeOrShowsAll()
        Seed()
        Using main As frmMain = StartMain()
            main.txtCustomerCD.Text = "00001"
            ' Index 0 brings back all 4 rows, and index 2 leaves the two B5 rates.
            main.cbMailSize.SelectedIndex = 2
            Assert.Equal({"B5", "B5"}, Column(main.dgvView, "サイズ"))
            main.cbMailSize.SelectedIndex = 0
            Assert.Equal(4, main.dgvView.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub QuantitiesGiveSubtotalsAndATotalThatCountsRowsTheSizeFilterHides()
        Seed()
        Using main As frmMain = StartMain()
            main.txtCustomerCD.Text = "00001"
            Dim grid As DataGridView = main.dgvView
            Assert.Equal({"￥110", "x", "0", "=", "\0"}, {"料金", "x", "数量", "=", "小計"}.Select(Function(c) CStr(grid.Rows(0).Cells(c).FormattedValue)).ToArray())

            ' The subtotal is rate × quantity, 110 × 3 = 330, and the total matches while it is
            ' the only one.
            Edit(grid, 0, "数量", "3")
            Assert.Equal(330, grid.Rows(0).Cells("小計").Value)
            Assert.Equal(330.ToString("c"), main.txtTotal.Text)

            main.cbMailSize.SelectedIndex = 2
            ' Under the B5 filter the first row's rate is 210, so 210 × 2 = 420; the total 330 +
            ' 420 = 750 still counts the hidden A4 row.
            Edit(grid, 0, "数量", "2")
            Assert.Equal(420, grid.Rows(0).Cells("小計").Value)
            Assert.Equal(750.ToString("c"), main.txtTotal.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AQuantityThatIsNotHalfWidthDigitsIsRefusedAndStays()
        Seed()
        Using main As frmMain = StartMain()
            main.txtCustomerCD.Text = "00001"
            ' The refused text brings one message, the cell stays in edit holding 3a, and the
            ' subtotal keeps DBNull.
            Edit(main.dgvView, 0, "数量", "3a", Press(DialogResult.OK))
            Assert.Equal("半角数字で入力してください。", Messages.Single())
            Assert.True(main.dgvView.IsCurrentCellInEditMode)
            Assert.Equal("3a", main.dgvView.EditingControl.Text)
            Assert.Equal(DBNull.Value, main.dgvView.Rows(0).Cells("小計").Value)
        End Using
    End Sub

    <Fact>
    Public Sub MenuButtonsOpenTheSetupReloadTheViewOpenTheHelpAndClose()
        Seed()
        Using main As frmMain = StartMain()
            ' The setup window adds a customer and closes, and the main list then holds 3.
            Run(Sub() main.btnSetup.PerformClick(),
                Sub(f)
                    CType(f, dlgSetup).btnAdd.PerformClick()
                    CType(f, dlgSetup).btnExit.PerformClick()
                End Sub)
            Assert.Equal(3, main.lbCustomerName.Items.Count)

            ' ヘルプ hands the help address to the desktop's opener, xdg-open (here a script that keeps its
            ' arguments); with no opener on the PATH it shows the error.
            Dim path As String = Environment.GetEnvironmentVariable("PATH")
            Dim opener As String = Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "mailbin-opener")).FullName
            Dim kept As String = IO.Path.Combine(opener, "args")
            File.Delete(kept)
            ' The script writes to a .new file and renames it, so the wait below never reads a
            ' half-written file.
            File.WriteAllText(IO.Path.Combine(opener, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" > """ & kept & ".new"" && mv """ & kept & ".new"" """ & kept & """" & vbLf)
            ' Marked executable so that the PATH lookup can run it.
            Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("chmod", "+x xdg-open") With {.UseShellExecute = False, .WorkingDirectory = opener}).WaitForExit()
            Try
                Environment.SetEnvironmentVariable("PATH", opener & ":" & path)
                Run(Sub() main.btnHelp.PerformClick())
                ' The opener runs as its own process, so its file is awaited for up to 10 seconds.
                Dim until As Date = Now.AddSeconds(10)
                Do Until File.Exists(kept) OrElse Now > until
                    Threading.Thread.Sleep(100)
                Loop
                Assert.Equal("http://www.manual.example/MS/Help/Help.html", File.ReadAllText(kept).Trim())
                Assert.Empty(Messages)

                ' With only a missing folder on PATH no opener is found, and the error message is
                ' answered with OK.
                Environment.SetEnvironmentVariable("PATH", "/nonexistent")
                Run(Sub() main.btnHelp.PerformClick(), Press(DialogResult.OK))
            Finally
                ' PATH is put back in Finally so that a failed assertion still leaves it as it
                ' was.
                Environment.SetEnvironmentVariable("PATH", path)
            End Try
            Assert.NotEmpty(Messages.Single())

            main.btnExit.PerformClick()
            Assert.True(main.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub IsIntegerTakesOnlyDigits()
        Assert.True(IsInteger("0123"))
        ' An empty string, a letter, a sign, a decimal point and a leading space are each refused.
        For Each text As String In {"", "12a", "-1", "1.5", " 1"}
            Assert.False(IsInteger(text), text)
        Next
    End Sub

End Class
