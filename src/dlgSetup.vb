' This form is a maintenance dialog for four lists picked in cbCategory (顧客, サイズ, 地域, 料金). It
' binds the matching table to dgvView and writes each add, delete and cell edit straight to an
' Access database through OleDb. The category text also serves as the table prefix (text + "マスタ"),
' the name column and the ID/CD column prefix, so SQL and DataTable filters are all built from it.
' For 料金, the add and delete buttons are hidden and a customer panel appears instead. On that
' panel, the code box and name combo keep each other in step and filter the grid by 顧客ID.
Imports System.IO
Imports System.Data.OleDb

Public Class dlgSetup

#Region "イベント"

#Region "フォームイベント"

    Private Sub dlgSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '接続文字列を格納 マイドキュメントに置いている場合
        Dim dbPath As String = Path.Combine( _
            Environment.GetFolderPath(Environment.SpecialFolder.Personal), _
            My.Application.Info.ProductName)
        ' Provider is the connection string used by every handler below. Data.mdb is expected in a
        ' folder named after the product, under the user's Documents folder.
        Provider = "Provider=Microsoft.Jet.OLEDB.4.0;" + _
            "Jet OLEDB:database Password=password;" + _
            "Data Source=" + dbPath + "\Data.mdb"

        ' datagridviewの設定調整
        dgvView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' Single full-row selection makes CurrentRow the one row that delete, validation and the
        ' UPDATE in CellParsing act on.
        dgvView.MultiSelect = False

        'ComboBoxにデータ追加
        cbCategory.Items.Add("顧客")
        ' Each item's text is used verbatim in table names, column names and SQL, so it must match
        ' the database objects exactly.
        cbCategory.Items.Add("サイズ")
        cbCategory.Items.Add("地域")
        cbCategory.Items.Add("料金")

        ' Moving from no selection to index 0 raises SelectedIndexChanged, which loads 顧客マスタ into
        ' the grid, so Provider has to be assigned before this line.
        cbCategory.SelectedIndex = 0

    End Sub

    Private Sub dlgSetup_FormClosed(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Close does not dispose a form shown with ShowDialog, so the dialog disposes itself here.
        Me.Dispose()

    End Sub

#End Region

#Region "コントロールイベント"

    Private Sub cbCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCategory.SelectedIndexChanged

        ' The grid is rebound before the panel visibility changes, because
        ' pnlCustomer_VisibleChanged filters dgvView's table and needs the 料金情報 table already
        ' bound.
        SetdgvView()

        ' Changing Visible raises pnlCustomer_VisibleChanged, which reloads or clears the customer
        ' controls.
        pnlCustomer.Visible = cbCategory.Text = "料金"

        btnAdd.Visible = cbCategory.Text <> "料金"
        btnDelete.Visible = cbCategory.Text <> "料金"

    End Sub

#Region "料金関連の動き"

    Private Sub pnlCustomer_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlCustomer.VisibleChanged

        ' Both customer controls are reset on every show or hide, so the panel never keeps the
        ' previous customer.
        txtCustomerCD.Text = ""
        cbCustomerName.DataSource = Nothing

        If pnlCustomer.Visible = False Then
            Exit Sub
        End If

        ' Fill opens and closes the connection by itself, so no explicit Open is needed here.
        Using OleDbCn As New OleDbConnection(Provider)
            Using OleDbCmd As OleDbCommand = OleDbCn.CreateCommand
                Using OleDbDa As New OleDbDataAdapter(OleDbCmd)

                    Dim dt As New DataTable

                    OleDbCmd.CommandText = "SELECT * FROM 顧客情報"
                    OleDbDa.Fill(dt)

                    cbCustomerName.ValueMember = "顧客ID"
                    cbCustomerName.DisplayMember = "表示"
                    ' Binding raises SelectedValueChanged. With DataSource now set, that handler
                    ' filters the grid to the first customer and fills txtCustomerCD.
                    cbCustomerName.DataSource = dt

                    ' 選択されていない場合、DataGridViewにデータを出さない
                    If cbCustomerName.SelectedValue Is Nothing = True Then
                        ' If 顧客情報 has no rows, nothing is selected, and the bound 料金情報 table is
                        ' filtered on 顧客ID -1 so the grid shows no rows.
                        dt = dgvView.DataSource
                        dt.DefaultView.RowFilter = "顧客ID = -1"
                    End If

                End Using
            End Using
        End Using

    End Sub

    Private Sub txtCustomerCD_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCustomerCD.Enter

        ' Selecting all text on entry lets a newly typed code replace the old one.
        txtCustomerCD.Select(0, txtCustomerCD.Text.Length)

    End Sub

    Private Sub txtCustomerCD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCustomerCD.TextChanged

        If pnlCustomer.Visible = False Then
            Exit Sub
        End If

        ' -1 serves as a value to select when there is no code to look up, so the combo holds no
        ' customer.
        If txtCustomerCD.Text = "" Then
            cbCustomerName.SelectedValue = -1
        Else
            Using OleDbCn As New OleDbConnection(Provider)
                Using OleDbCmd As OleDbCommand = OleDbCn.CreateCommand
                    OleDbCmd.CommandText = "SELECT 顧客ID FROM 顧客マスタ WHERE 顧客CD = ?"
                    OleDbCmd.Parameters.AddWithValue("@顧客CD", txtCustomerCD.Text)

                    OleDbCn.Open()
                    ' ExecuteScalar gives Nothing when no row matches. Convert.ToString turns
                    ' that, or a DBNull, into "", so "" here means an unknown code.
                    Dim customerID As String = Convert.ToString(OleDbCmd.ExecuteScalar())

                    If customerID = "" Then
                        cbCustomerName.SelectedValue = -1
                    Else
                        ' The combo handler then writes the code back from its display text. When
                        ' that text equals what was typed, TextChanged is not raised again.
                        cbCustomerName.SelectedValue = Convert.ToInt32(customerID)
                    End If
                End Using
            End Using
        End If

    End Sub

    Private Sub cbCustomerName_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbCustomerName.SelectedValueChanged

        ' While the panel is hidden, the grid holds another category's table, so no 顧客ID filter is
        ' applied.
        If pnlCustomer.Visible = False Then
            Exit Sub
        End If

        ' 初期表示時は処理を行わない
        If cbCustomerName.DataSource Is Nothing = True Then
            Exit Sub
        End If

        Dim filter As String = "顧客ID = -1"
        If cbCustomerName.SelectedValue Is Nothing = False Then
            ' For example, SelectedValue 12 gives the filter "顧客ID = 12".
            filter = "顧客ID = " + Convert.ToString(cbCustomerName.SelectedValue)

            ' The display text is split at its first space, and the part before it is taken as the
            ' code, so "00012 abc" puts "00012" in the text box.
            txtCustomerCD.Text = cbCustomerName.Text.Split(" "c)(0)
        End If

        Dim dt As DataTable
        dt = dgvView.DataSource
        ' RowFilter works on DefaultView, which the bound grid shows, so other customers' rows are
        ' hidden rather than removed.
        dt.DefaultView.RowFilter = filter

    End Sub

#End Region

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        If cbCategory.Text = "料金" Then
            Exit Sub
        End If

        Dim dt As DataTable
        dt = dgvView.DataSource

        Dim dr As DataRow
        dr = dt.NewRow()

        Dim i As Integer = 1
        Dim newDataText As String
        Dim selectedRow As DataRow()

        ' The loop finds the first unused default name. For example, with 新しいサイズ1 and 新しいサイズ2
        ' present, i ends at 3 and the row gets 新しいサイズ3.
        Do

            newDataText = "新しい" + cbCategory.Text + i.ToString()
            selectedRow = dt.Select(cbCategory.Text + " = '" + newDataText + "'")

            If selectedRow.Length = 0 Then
                Exit Do
            End If

            i = i + 1
        Loop

        dr.Item(cbCategory.Text) = newDataText

        If cbCategory.Text = "顧客" Then

            Dim no As Integer = 0

            ' Compute returns DBNull on an empty table, so the first code becomes 00001. Codes are
            ' zero-padded to five digits, so Max on the text matches numeric order: 00041 gives
            ' 41, and the new code is 00042.
            If dt.Compute("Max(顧客CD)", Nothing) IsNot DBNull.Value Then
                no = Convert.ToInt32(dt.Compute("Max(顧客CD)", Nothing))
            End If

            dr.Item("顧客CD") = (no + 1).ToString("00000")

        End If

        Using OleDbCn As New OleDbConnection(Provider)
            Using OleDbCmd As OleDbCommand = OleDbCn.CreateCommand

                ' For サイズ this builds "INSERT INTO サイズマスタ (サイズ) VALUES (?)". OleDb parameters bind
                ' by position, so the CD parameter is added before the name to match the ? order.
                OleDbCmd.CommandText = _
                    "INSERT INTO " + cbCategory.Text + "マスタ (" + cbCategory.Text + _
                      ") VALUES (?)"

                ' For 顧客 the statement becomes "INSERT INTO 顧客マスタ (顧客CD, 顧客) VALUES (?, ?)".
                If cbCategory.Text = "顧客" Then
                    OleDbCmd.CommandText = _
                        "INSERT INTO 顧客マスタ (" + cbCategory.Text + _
                         "CD, " + cbCategory.Text + _
                          ") VALUES (?, ?)"
                    OleDbCmd.Parameters.AddWithValue("@" + cbCategory.Text + "CD", dr.Item(cbCategory.Text + "CD").ToString())
                End If
                OleDbCmd.Parameters.AddWithValue("@" + cbCategory.Text, dr.Item(cbCategory.Text).ToString())

                OleDbCn.Open()
                OleDbCmd.ExecuteNonQuery()

                ' GetIdentity gets the connection that ran the INSERT, while it is still open, and
                ' the returned ID is stored in the new row.
                dr.Item(cbCategory.Text + "ID") = GetIdentity(OleDbCn)
                OleDbCn.Close()

                AddPriceInfo(cbCategory.Text, dr.Item(cbCategory.Text + "ID").ToString())
            End Using
        End Using

        ' The row joins the grid's table only after the database insert succeeded, so a thrown
        ' error leaves the grid as it was.
        dt.Rows.Add(dr)

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        If cbCategory.Text = "料金" Then
            Exit Sub
        End If

        ' An empty grid has no current row to delete.
        If dgvView.CurrentRow Is Nothing Then
            Exit Sub
        End If

        If MessageBox.Show( _
            cbCategory.Text + " " & dgvView.CurrentRow.Cells(cbCategory.Text).Value & " を削除します。", _
            "削除確認", _
            MessageBoxButtons.OKCancel, _
            MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        Dim dt As DataTable
        dt = dgvView.DataSource

        Using OleDbCn As New OleDbConnection(Provider)
            Using OleDbCmd As OleDbCommand = OleDbCn.CreateCommand
                ' Both DELETEs share one open connection. The 料金マスタ rows for the ID go first, then
                ' the master row itself.
                OleDbCn.Open()

                ' 料金マスタからデータの削除
                OleDbCmd.CommandText = _
                    "DELETE FROM 料金マスタ WHERE " + cbCategory.Text + "ID = " + dgvView.CurrentRow.Cells(cbCategory.Text + "ID").Value.ToString()
                OleDbCmd.ExecuteNonQuery()

                ' マスタからデータの削除
                OleDbCmd.CommandText = _
                    "DELETE FROM " + cbCategory.Text + "マスタ WHERE " + cbCategory.Text + "ID = " + dgvView.CurrentRow.Cells(cbCategory.Text + "ID").Value.ToString()
                OleDbCmd.ExecuteNonQuery()

                OleDbCn.Close()
            End Using
        End Using

        Dim selectedRow As DataRow()
        ' The DataTable row is found by ID rather than by grid position, and Delete marks it as
        ' deleted, which removes it from the view the grid shows.
        selectedRow = dt.Select(cbCategory.Text + "ID = " + dgvView.CurrentRow.Cells(cbCategory.Text + "ID").Value.ToString())

        selectedRow(0).Delete()

    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click

        Dim d As New dlgImport(Me)
        d.ShowDialog()
        ' Reloads the grid so it shows the imported data, for 料金 those of the picked customer.
        SetdgvView()
        ' Calling the handler directly reapplies the customer filter to the freshly bound table.
        ' It returns at once when the panel is hidden.
        cbCustomerName_SelectedValueChanged(cbCustomerName, EventArgs.Empty)

    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        ' The name is the category, "リスト", the current date as yyMMdd and ".xls", so サイズ gives
        ' サイズリスト followed by six digits.
        Dim filename = cbCategory.Text + "リスト" + Now.ToString("yyMMdd") + ".xls"
        If cbCategory.Text = "料金" Then
            ' Mid from the 7th character skips the five-digit code and the space in the display
            ' text. For example, "00012 abc" gives "abc", and no customer gives "".
            filename = "料金リスト(" + Mid(cbCustomerName.Text, 7) + ")" + Now.ToString("yyMMdd") + ".xls"
        End If

        ' dgvView（DataGridView）をエクセルファイルに変換
        If FileExport(dgvView, filename) = False Then
            Exit Sub
        End If

        MessageBox.Show( _
            "デスクトップにExcelファイル " + filename + " を出力しました。", _
            "エクスポート")

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        ' Closing raises FormClosed, which disposes the dialog.
        Me.Close()

    End Sub

#Region "DataGridView"

    ''' <summary>
    ''' In the サイズ and 地域 columns, runs of equal values are drawn as one block: text only on the
    ''' first row of a run, with the borders between equal rows hidden. For example, 地域 values A, A,
    ''' B draw A on row 0 with no bottom line, nothing on row 1, and B on row 2.
    ''' </summary>
    Private Sub dgvView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvView.CellPainting

        '列ヘッダーなど以外のセルが描画されようとしているか調べる
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Then
            Exit Sub
        End If

        '背景を塗り分ける列か調べる
        If dgvView.Columns(e.ColumnIndex).Name = "サイズ" Or dgvView.Columns(e.ColumnIndex).Name = "地域" Then

            ' 一つ上の値と同じ時は値を描画しない。
            Dim paintBorder As Boolean
            ' paintBorder is True on row 0 or when the value differs from the row above, and it
            ' decides whether the text is drawn.
            paintBorder = Not (e.RowIndex <> 0 AndAlso Not (e.Value <> dgvView.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value))

            ' 最初の行の時は値を描画する。
            If paintBorder = True Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Else
                ' Every part except ContentForeground is painted, so the background and borders
                ' stay but the repeated text is left out.
                e.Paint(e.ClipBounds, _
                 DataGridViewPaintParts.All And
                 Not (DataGridViewPaintParts.ContentForeground))
            End If

            ' 最後の行じゃなく1つ下の値と同じ時は下側の罫線を背景色で消す。
            If e.RowIndex < dgvView.Rows.Count - 1 AndAlso e.Value = dgvView.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value Then

                ' Drawing the bottom line in the cell's back colour hides the border. Stopping at
                ' Right - 2 keeps the vertical grid line.
                Using p As New Pen(e.CellStyle.BackColor)
                    e.Graphics.DrawLine( _
                        p, _
                        New Point(e.CellBounds.Left, e.CellBounds.Bottom - 1), _
                        New Point(e.CellBounds.Right - 2, e.CellBounds.Bottom - 1))
                End Using

            End If

            ' Handled stops the default painting from drawing over the custom result.
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' CellParsing runs after CellValidating passes, when the edit is committed, so a rejected
    ''' value never reaches this UPDATE. ParsingApplied makes the grid take e.Value as it is.
    ''' </summary>
    Private Sub dgvView_CellParsing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles dgvView.CellParsing

        ' 入力値が変更されたと仮定するかどうかを示す
        e.ParsingApplied = True

        Using OleDbCn As New OleDbConnection(Provider)
            Using OleDbCmd As OleDbCommand = OleDbCn.CreateCommand

                ' Editing サイズ builds "UPDATE サイズマスタ SET サイズ = ? WHERE サイズID = ?". The value is
                ' added first, then the ID, to match the positional ?s.
                OleDbCmd.CommandText = _
                    "UPDATE " + cbCategory.Text + "マスタ" + _
                     " SET " + dgvView.Columns(e.ColumnIndex).Name + _
                      " = ?" + _
                        " WHERE " + cbCategory.Text + "ID = ?"
                OleDbCmd.Parameters.AddWithValue("@" + dgvView.Columns(e.ColumnIndex).Name, e.Value.ToString())
                OleDbCmd.Parameters.AddWithValue("@" + cbCategory.Text + "ID", dgvView.CurrentRow.Cells(cbCategory.Text + "ID").Value)

                OleDbCn.Open()
                OleDbCmd.ExecuteNonQuery()
                OleDbCn.Close()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Cells left without editing are not checked, so moving through existing data raises no
    ''' messages.
    ''' </summary>
    Private Sub dgvView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvView.CellValidating

        ' データの更新があった場合に処理を行う
        If dgvView.IsCurrentCellDirty = False Then
            Exit Sub
        End If

        If dgvView.Columns(e.ColumnIndex).Name = "顧客CD" Then

            ' The code must be exactly five characters and pass IsInteger, so "00123" is accepted
            ' and "123" is rejected on length.
            If IsInteger(e.FormattedValue) = False Or e.FormattedValue.ToString().Length <> 5 Then
                MessageBox.Show( _
                    "顧客CDは5桁の半角数字で入力してください。", _
                    "入力エラー", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)

                e.Cancel = True
            Else
                Dim dt As DataTable
                dt = dgvView.DataSource

                Dim IDColumnName As String = cbCategory.Text + "ID"
                Dim selectedRow As DataRow()
                ' The current row is excluded by its ID, so keeping a row's own code is not
                ' counted as a duplicate.
                selectedRow = dt.Select(dgvView.Columns(e.ColumnIndex).Name + " = '" & e.FormattedValue & "' AND " & IDColumnName & " <> " & dgvView.CurrentRow.Cells(IDColumnName).Value.ToString())

                If selectedRow.Length >= 1 Then
                    MessageBox.Show( _
                        e.FormattedValue & " は既に登録されています。", _
                        "入力エラー", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)

                    e.Cancel = True
                End If
            End If

        ElseIf dgvView.Columns(e.ColumnIndex).Name = "料金" Then

            ' 料金 values are only checked with IsInteger, with no length or duplicate check.
            If IsInteger(e.FormattedValue) = False Then

                MessageBox.Show( _
                    "料金は半角数字で入力してください。", _
                    "入力エラー", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)

                e.Cancel = True
            End If
        Else
            ' 入力チェック
            If e.FormattedValue.ToString() = "" Then

                MessageBox.Show( _
                    dgvView.Columns(e.ColumnIndex).Name + " は必須入力項目です。", _
                    "入力エラー", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)

                e.Cancel = True
            ElseIf e.FormattedValue.ToString().Length > 255 Then


                MessageBox.Show( _
                    dgvView.Columns(e.ColumnIndex).Name + " は255文字以内で入力してください。", _
                    "入力エラー", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)

                e.Cancel = True
            ElseIf e.FormattedValue.ToString().Contains("'") Then

                MessageBox.Show( _
                    "シングルクォーテーション（'）は入力はできません。", _
                    "入力エラー", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)

                e.Cancel = True
            End If

            ' 同じサイズor同じ地域があるか確認
            Dim dt As DataTable
            dt = dgvView.DataSource

            Dim IDColumnName As String = cbCategory.Text + "ID"
            Dim selectedRow As DataRow()
            ' Quotes are doubled so that an entered ' cannot break the Select expression.
            selectedRow = dt.Select(dgvView.Columns(e.ColumnIndex).Name + " = '" & e.FormattedValue.ToString().Replace("'", "''") & "' AND " & IDColumnName & " <> " & dgvView.CurrentRow.Cells(IDColumnName).Value.ToString())

            If selectedRow.Length >= 1 Then
                MessageBox.Show( _
                    e.FormattedValue & " は既に登録されています。", _
                    "入力エラー", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)

                e.Cancel = True
            End If
        End If

    End Sub

#End Region

#End Region

#End Region

#Region "関数、メソッドなど"

    ''' <summary>
    ''' 料金 loads 料金情報, and the other categories load their マスタ table.
    ''' </summary>
    Private Sub SetdgvView()

        Dim TableName As String = cbCategory.Text + "マスタ"
        If cbCategory.Text = "料金" Then
            TableName = cbCategory.Text + "情報"
        End If

        Dim dt As DataTable

        ' データグリッドにデータセット
        dt = GetTable(TableName)

        ' Clearing DataSource first drops the old category's columns, so the new table's columns
        ' are generated fresh.
        dgvView.DataSource = Nothing
        dgvView.DataSource = dt

        For i = 0 To dgvView.Columns.Count - 1
            SetdgvViewColumn(dgvView.Columns(i))

            ' For 料金, the loop makes only the 料金 column writable. For the other categories it
            ' makes every column writable.
            If cbCategory.Text <> "料金" Or dgvView.Columns(i).Name = "料金" Then
                dgvView.Columns(i).ReadOnly = False
            End If

            ' If no cell is current, the first visible column of row 0 becomes current, and later
            ' passes skip this once one is set.
            If dgvView.Rows.Count <> 0 AndAlso dgvView.CurrentCell Is Nothing = True Then
                If dgvView.Columns(i).Visible = True Then
                    dgvView.CurrentCell = dgvView.Rows(0).Cells(i)
                End If
            End If
        Next

    End Sub

#End Region

End Class
