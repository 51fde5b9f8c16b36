' Hosts a Windows Forms window for totalling per-customer charges from a password-protected Jet
' database. Load prepares the settings file, copies a template database into My Documents on first
' run and builds the connection string that every query method uses. ResetView then fills the
' grid, the customer list and the size combo. Selecting a customer by code or by list narrows the
' grid through a DataView row filter. Typing a quantity recomputes that row's subtotal and the
' customer's total.
Imports System.IO
Imports System.Data.OleDb

Public Class frmMain
    ''' <summary>
    ''' Concatenated into the Jet connection string in Load, so it must match the password set on
    ''' Data.mdb.
    ''' </summary>
    Private Const DBPASSWORD As String = "password" ' 適当なパスワードを文字列設定

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strDataPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), _
                                                    Application.CompanyName & "\" & Application.ProductName)

        ' AppDataフォルダの存在チェック
        If (System.IO.Directory.Exists(strDataPath) = False) Then
            ' CreateDirectory also creates the company-level parent, so one call covers both
            ' levels.
            Directory.CreateDirectory(strDataPath)
        End If

        ' 設定ファイルの存在チェック
        If (IO.File.Exists(Settings.GetSettingPath()) = False) Then
            Settings.SaveToBinaryFile()
        End If

        ' 設定ファイルの読み込み
        Dim baseSoftwareID As Integer = Settings.Instance.SoftwareID
        ' SoftwareID is read before and after loading, so a file written for a different ID can be
        ' detected.
        Settings.LoadFromBinaryFile()

        ' 設定ファイルの浄化
        If (baseSoftwareID <> Settings.Instance.SoftwareID) Then
            ' A mismatched file is deleted and replaced by defaults rather than kept.
            IO.File.Delete(Settings.GetSettingPath())
            Settings.Instance = New Settings
            Settings.SaveToBinaryFile()
        End If

        Dim dataPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), _
                                                                    My.Application.Info.ProductName)

        ' マイドキュメントフォルダにデータベースファイルが存在しない場合
        If (File.Exists(dataPath & "\Data.mdb") = False) Then

            ' ドキュメントフォルダの存在チェック
            If (Directory.Exists(dataPath) = False) Then
                ' The template is copied only when no Data.mdb exists, so a user's existing
                ' database is never overwritten.
                Directory.CreateDirectory(dataPath)
            End If

            ' 雛形データベースのコピー
            File.Copy(Application.StartupPath & "\Data.mdb", dataPath & "\Data.mdb")
        End If

        ' Every query in this form opens a fresh connection from this string, so it must be set
        ' before ResetView runs.
        Provider = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:database Password=" & DBPASSWORD & _
                                 ";Data Source=" & dataPath & "\Data.mdb"

        Text = My.Application.Info.ProductName


        ' 最小化サイズの調整
        Me.MinimumSize = Me.Size

        ' 表示リセット
        ResetView()

    End Sub

    ''' <summary>
    ''' Runs after the window is visible, so the key dialog can use this form as its owner.
    ''' </summary>
    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' ライセンスキーのチェック
        If KeyCheck("U") = False Then

            Dim Dlg As New dlgLicenceKey
            ' Only Cancel closes the application; any other result leaves the form open.
            If Dlg.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                Me.Close()
            End If
        End If

    End Sub

#Region "DataGridView関連イベント"

    ' DataGridView関連イベント
    Private Sub dgvView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvView.CellPainting

        ' 見出しセルのペイントは対象外
        If e.ColumnIndex < 0 Or e.RowIndex < 0 Then Exit Sub

        ' 対象となる列か
        If dgvView.Columns(e.ColumnIndex).Name = "サイズ" Or dgvView.Columns(e.ColumnIndex).Name = "地域" Then

            ' 先頭行、若しくは表示値が上の行と等しくない
            If e.RowIndex = 0 OrElse e.Value <> dgvView.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value Then

                ' 通常の境界線を引いて
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Else

                ' 先頭行以外で上の行と値が等しいならセル境界線を無効化
                e.Paint(e.ClipBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border _
                                    Or DataGridViewPaintParts.ContentBackground Or DataGridViewPaintParts.ErrorIcon _
                                    Or DataGridViewPaintParts.Focus Or DataGridViewPaintParts.SelectionBackground)
            End If

            ' 最終行でなく、表示値が下の行と等しい場合
            If e.RowIndex < dgvView.Rows.Count - 1 AndAlso e.Value = dgvView.Rows(e.RowIndex + 1).Cells(e.ColumnIndex).Value Then

                ' 下部のセル区切り線を背景色で消す
                Using p As New Pen(e.CellStyle.BackColor)
                    ' Draws over the bottom grid line, from Left to Right - 2 at Bottom - 1, in
                    ' the cell's back colour, so two equal cells read as one block.
                    e.Graphics.DrawLine(p, New Point(e.CellBounds.Left, e.CellBounds.Bottom - 1), _
                                                                         New Point(e.CellBounds.Right - 2, e.CellBounds.Bottom - 1))
                End Using
            End If

            ' Without Handled the default painting would run afterwards and restore the hidden
            ' text and border.
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' For size and region cells, a value equal to the row above is painted without
    ''' ContentForeground, so only the first of a run shows text. With sizes A, A, B, row 1 shows no
    ''' text and row 0 loses its bottom line.
    ''' </summary>
    Private Sub dgvView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvView.CellValidating

        ' 数量列
        If dgvView.CurrentCell.OwningColumn.Name = "数量" Then

            ' 半角整数チェック
            If IsInteger(CStr(e.FormattedValue)) = False Then

                ' 入力エラー
                MessageBox.Show("半角数字で入力してください。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Cancelling keeps the cell in edit mode until the text passes IsInteger.
                e.Cancel = True
            End If

        End If

    End Sub

    Private Sub dgvView_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvView.CellValidated

        ' 数量が編集された場合
        If dgvView.Columns(e.ColumnIndex).Name <> "数量" Then Exit Sub

        ' A cleared quantity also clears the subtotal, and SettxtTotal skips DBNull subtotals.
        If Convert.ToString(dgvView.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = "" Then

            dgvView.Rows(e.RowIndex).Cells("数量").Value = DBNull.Value
            dgvView.Rows(e.RowIndex).Cells("小計").Value = DBNull.Value
        Else

            ' For example, a fee of 500 and a quantity of 3 give a subtotal of 1500.
            dgvView.Rows(e.RowIndex).Cells("小計").Value = dgvView.Rows(e.RowIndex).Cells("料金").Value * dgvView.Rows(e.RowIndex).Cells("数量").Value
        End If

        ' The total is recomputed after every quantity edit, not only on customer changes.
        SettxtTotal()

    End Sub

#End Region

#Region "ComboBox_TextChanged関連イベント"

    ' txtCustomerCD関連イベント
    Private Sub txtCustomerCD_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomerCD.Enter

        ' フォーカス移動時全選択
        txtCustomerCD.Select(0, txtCustomerCD.Text.Length)

    End Sub

    ''' <summary>
    ''' Each keystroke runs one lookup, and a code with no match maps to -1.
    ''' </summary>
    Private Sub txtCustomerCD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCustomerCD.TextChanged

        ' テキストが空白の場合
        If txtCustomerCD.Text = "" Then

            ' 監視対象無し
            lbCustomerName.SelectedValue = -1
        Else

            Using oleDbCon As New OleDbConnection(Provider)
                Using cmd As OleDbCommand = oleDbCon.CreateCommand()
                    cmd.CommandText = "SELECT 顧客ID FROM 顧客マスタ WHERE 顧客CD = ?"
                    cmd.Parameters.AddWithValue("@顧客CD", txtCustomerCD.Text)

                    oleDbCon.Open()
                    ' ExecuteScalar gives Nothing when no row matches, and Convert.ToString turns
                    ' that into "", which selects the -1 branch.
                    Dim ID As String = Convert.ToString(cmd.ExecuteScalar)

                    ' 該当IDの顧客無し
                    If ID = "" Then
                        ' -1 is the same no-customer marker that SetTableRowFilter uses as its
                        ' default.
                        lbCustomerName.SelectedValue = -1
                    Else
                        ' 該当IDの顧客
                        lbCustomerName.SelectedValue = Convert.ToInt32(ID)
                    End If

                End Using
            End Using
        End If

    End Sub

    ' lbCustomerName関連イベント
    Private Sub lbCustomerName_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbCustomerName.SelectedValueChanged

        ' bindされていない場合
        If lbCustomerName.DataSource Is Nothing Then Exit Sub

        ' 選択された顧客のCDがテキストボックスと異なる場合
        If lbCustomerName.SelectedValue IsNot Nothing AndAlso txtCustomerCD.Text <> lbCustomerName.Text.Split(" ")(0) Then

            ' テキストボックスに表示
            txtCustomerCD.Text = lbCustomerName.Text.Split(" ")(0)
        End If

        ' フィルター適用
        SetTableRowFilter()
        ' The list's display text starts with the customer code before the first space. The text
        ' box is written only when it differs, so TextChanged does not feed back into another
        ' lookup.
        SettxtTotal()

    End Sub

    ' cbMailSize関連イベント
    Private Sub cbMailSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMailSize.SelectedIndexChanged

        ' フィルター適用
        SetTableRowFilter()

    End Sub

#End Region

#Region "合計TextBox周り"

    ''' <summary>
    ''' Selecting all text makes typing replace the total rather than append to it.
    ''' </summary>
    Private Sub txtTotal_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTotal.Enter

        ' フォーカス移動時全選択
        txtTotal.Select(0, txtTotal.Text.Length)

    End Sub

#End Region

#Region "メニュー関連"
    Private Sub btnSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetup.Click

        ' Closing the setup dialog always reloads the view, which discards unsaved quantities.
        Dim Dlg As New dlgSetup
        Dlg.ShowDialog()
        Dlg.Dispose()

        ' 表示更新
        ResetView()

    End Sub

    Private Sub btnAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbout.Click

        Dim Dlg As New dlgAbout
        Dlg.ShowDialog()
        Dlg.Dispose()

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        ' ヘルプの起動
        LoadHelp()

    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click

        Me.Close()

    End Sub

#End Region

#Region "表示関数"
    ''' <summary>
    ''' The order matters: the grid's DataTable must exist before the list and combo bindings raise
    ''' the events that filter and total it.
    ''' </summary>
    Private Sub ResetView()

        ' 表示の最新化
        SetdgvView()
        SetlbCustomerName()
        SetcbMailSize()

        ' 初期フォーカス
        txtCustomerCD.Select(0, txtCustomerCD.Text.Length)
    End Sub

    ''' <summary>
    ''' The grid is rebuilt from a new DataTable on each call, so quantities and subtotals live only
    ''' in memory.
    ''' </summary>
    Private Sub SetdgvView()

        ' データグリッドビューのクリア
        dgvView.DataSource = Nothing
        dgvView.Columns.Clear()

        Using oleDbCon As New OleDbConnection(Provider)
            Using cmd As OleDbCommand = oleDbCon.CreateCommand()
                Using da As New OleDbDataAdapter(cmd)
                    Dim dt As DataTable = New DataTable
                    cmd.CommandText = "SELECT * FROM 料金情報"
                    da.Fill(dt)
                    ' x, 数量, = and 小計 are added after Fill, so they are in-memory columns with no
                    ' counterpart in 料金情報.
                    Dim dc As DataColumn = New DataColumn("x", GetType(String))
                    dt.Columns.Add(dc)
                    dc = New DataColumn("数量", GetType(Integer))
                    dt.Columns.Add(dc)
                    dc = New DataColumn("=", GetType(String))
                    dt.Columns.Add(dc)
                    dc = New DataColumn("小計", GetType(Integer))
                    dt.Columns.Add(dc)
                    dgvView.DataSource = dt
                End Using
            End Using
        End Using

        ' 列設定
        For index As Integer = 0 To dgvView.Columns.Count - 1
            SetdgvViewColumn(dgvView.Columns(index))
            ' 初期セル設定
            If dgvView.Rows.Count > 0 AndAlso _
                dgvView.CurrentCell Is Nothing AndAlso dgvView.Columns(index).Visible = True Then
                ' The current cell becomes the first visible column of row 0, and is set only once
                ' per rebuild.
                dgvView.CurrentCell = dgvView.Rows(0).Cells(index)
            End If

        Next

    End Sub

    Private Sub SetlbCustomerName()

        Using oleDbCon As New OleDbConnection(Provider)
            Using cmd As OleDbCommand = oleDbCon.CreateCommand()
                Using da As New OleDbDataAdapter(cmd)
                    Dim dt As DataTable = New DataTable
                    cmd.CommandText = "SELECT * FROM 顧客情報"
                    da.Fill(dt)
                    ' DataSource is cleared before ValueMember and DisplayMember change, so the
                    ' list is rebound under the new member names.
                    lbCustomerName.DataSource = Nothing
                    lbCustomerName.ValueMember = "顧客ID"
                    lbCustomerName.DisplayMember = "表示"
                    lbCustomerName.DataSource = dt
                End Using
            End Using
        End Using
    End Sub

    Private Sub SetcbMailSize()
        cbMailSize.Items.Clear()

        Using oleDbCon As New OleDbConnection(Provider)
            Using cmd As OleDbCommand = oleDbCon.CreateCommand()
                Using da As New OleDbDataAdapter(cmd)
                    Dim dt As DataTable = New DataTable
                    cmd.CommandText = "SELECT * FROM サイズマスタ"
                    da.Fill(dt)

                    ' データをコピー
                    cbMailSize.Items.Add("すべて")
                    ' Index 0 is always "すべて", and sizes follow in query order, so
                    ' SetTableRowFilter treats index 0 as no size condition.
                    For Each Dr As DataRow In dt.Rows
                        cbMailSize.Items.Add(Dr("サイズ"))
                    Next

                    ' 初期選択
                    cbMailSize.SelectedIndex = 0
                End Using
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Changing RowFilter only hides rows in the DefaultView, so quantities on hidden rows are
    ''' kept.
    ''' </summary>
    Private Sub SetTableRowFilter()

        ' dgvの内容が空なら
        If dgvView.DataSource Is Nothing Then Exit Sub

        ' フィルタを作成
        Dim dt As DataTable = dgvView.DataSource
        ' With no customer selected, the filter keeps only rows whose 顧客ID equals -1.
        Dim filter As String = "顧客ID = -1"

        ' 選択された顧客がいれば
        If lbCustomerName.SelectedValue IsNot Nothing Then
            filter = "顧客ID = " & Convert.ToString(lbCustomerName.SelectedValue)
        End If

        ' 選択されたサイズが「すべて」でなければ
        If cbMailSize.SelectedIndex <> 0 Then
            ' For customer 12 and size 60, the filter becomes 顧客ID = 12 AND サイズ = '60'.
            filter &= " AND サイズ = '" & cbMailSize.Text & "'"
        End If

        dt.DefaultView.RowFilter = filter

    End Sub

    ''' <summary>
    ''' Resets the display first, so the early exit leaves a zero total.
    ''' </summary>
    Private Sub SettxtTotal()

        '0円に
        txtTotal.Text = "\0"

        ' 計算対象の顧客がいるか
        If lbCustomerName.SelectedValue Is Nothing Then Exit Sub

        ' 顧客に該当するデータで配列を作り、順番にトータルする
        Dim dt As DataTable = dgvView.DataSource
        ' Select runs on the whole table rather than the filtered view, so the total covers every
        ' size of the customer even while one size is shown.
        Dim dr() As DataRow = dt.Select("顧客ID = " & lbCustomerName.SelectedValue.ToString)
        Dim total As Integer = 0

        For Each value As DataRow In dr

            If value("小計") Is DBNull.Value Then
                ' 小計がない場合は加算しない
            Else
                ' Subtotals of 1500, empty and 800 add up to 2300, shown in the current culture's
                ' currency format.
                total += value("小計")
            End If

        Next

        ' 結果を￥表示で更新
        txtTotal.Text = total.ToString("c")

    End Sub

#End Region

End Class
