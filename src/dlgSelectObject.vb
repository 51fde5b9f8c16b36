''' <summary>
''' Dialog that shows a DataTable in a grid and either asks the user to pick one row or, in its
''' second mode, only reports results such as import errors or auto-numbered items. The
''' three-argument constructor turns on pick mode by giving strIDName a name; the one-argument
''' constructor leaves it empty, which disables both the selection check on close and the row lookup
''' in btnOK_Click. Load binds the grid and places the current cell. FormClosing refuses every user
''' close until btnOK_Click sets EndFlag, and after OK the caller reads the chosen row through
''' SelectRow.
''' </summary>
Public Class dlgSelectObject
    ' 終了するかを判定する変数
    '   False：いいえ
    '   True：はい
    Private EndFlag As Boolean

    ' DataTable取得用
    Private Table As DataTable

    ' メッセージを変更する際に必要なオブジェクト名
    ' （画面に表示するID名称）
    Private strIDName As String

    ' 選択された行（Private変数）
    Private _SelectRow As DataRow

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 動作を指定して、選択画面を開く場合のコンストラクタ
    ''' </summary>
    ''' <param name="t">対象のテーブル</param>
    ''' <param name="buf">画面に表示するメッセージ</param>
    ''' <param name="strTarget">表示する名称</param>
    ''' --------------------------------------------------------------------------------------------
    Public Sub New(ByVal t As DataTable, ByVal buf As String, ByVal strTarget As String)
        ' このコードはデザイナーで必要です。
        InitializeComponent()

        ' テーブルの移行
        Table = t
        ' The title, messages and Export visibility set here override the designer values because
        ' InitializeComponent has already run.
        Text = "選択"
        ' メッセージ
        lblInfo1.Text = buf
        lblInfo2.Text = "適用する対象を選択し、OKボタンを押してください。"
        ' Export is hidden in pick mode and offered only in the result mode.
        btnExport.Visible = False

        ' 表示する名称
        strIDName = strTarget

    End Sub

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 動作を指定せず、選択画面を開く場合のコンストラクタ
    ''' </summary>
    ''' <param name="t">処理終了後のテーブル</param>
    ''' --------------------------------------------------------------------------------------------
    Public Sub New(ByVal t As DataTable)
        ' このコードはデザイナーで必要です。
        InitializeComponent()

        ' テーブルの移行
        Table = t

        ' メッセージ
        If Table.Columns(0).ColumnName.Contains("エラー") Then
            ' The first column's name chooses the mode: a name containing エラー marks an import
            ' error list, and any other name is treated as auto-numbering output.
            Text = "インポートエラー"
            lblInfo1.Text = Table.Rows.Count & " 件のエラーが確認されました。"
            lblInfo2.Text = "内容を確認し、ファイルを更新して再度インポートを行ってください。"
        Else
            ' The row count in the messages is taken from the table passed in, so an empty table
            ' reports 0.
            Text = "自動採番"
            lblInfo1.Text = Table.Rows.Count & " 件の商品に対し、自動採番を行いました。"
            lblInfo2.Text = "以下がその結果です。"
        End If
        ' An empty name switches off the pick-mode checks in FormClosing and btnOK_Click.
        strIDName = ""
    End Sub

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 読み込み時の処理
    ''' </summary>
    ''' --------------------------------------------------------------------------------------------
    Private Sub dlgSelectObject_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' DataGridViewの設定
        dgvView.DataSource = Table
        'ヘッダの書式を設定
        Dim i As Integer
        ' Columns exist only after the DataSource binding above, so formatting runs here and not
        ' in the constructor.
        For i = 0 To dgvView.Columns.Count - 1
            ' SetdgvViewColumn runs for every column, hidden ones included.
            SetdgvViewColumn(dgvView.Columns(i))

            ' カレントセルの設定
            If dgvView.Rows.Count <> 0 And dgvView.CurrentCell Is Nothing And dgvView.Columns(i).Visible Then
                ' The first visible column gets the current cell in row 0, because a hidden column
                ' cannot hold it; for example, with column 0 hidden and column 1 visible, the cell
                ' is (0,1). After that CurrentCell is no longer Nothing, so later columns are
                ' skipped. With no rows it stays Nothing, and in pick mode closing is then
                ' blocked.
                dgvView.CurrentCell = dgvView.Rows.Item(0).Cells(i)
            End If
        Next i

        ' 終了の判定
        EndFlag = False
    End Sub

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 選択作業を実行しない場合の終了(確認)処理
    ''' </summary>
    ''' --------------------------------------------------------------------------------------------
    Private Sub dlgSelectObject_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' 選択が反映されていない場合
        If strIDName <> "" AndAlso dgvView.CurrentRow Is Nothing Then
            ' メッセージ
            MessageBox.Show("適用する対象を選択してください。", "エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' キャンセル
            e.Cancel = True
        End If

        ' 閉じる処理の場合の処理
        If e.CloseReason = CloseReason.UserClosing And EndFlag = False Then
            ' Me.Close in btnOK_Click also arrives as UserClosing, which is why EndFlag must be
            ' True before it. The title-bar close and Alt+F4 are always cancelled, so OK is the
            ' only way a user can leave the dialog.
            e.Cancel = True

        End If
    End Sub

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' エクスポートボタンをクリックした場合の処理
    ''' </summary>
    ''' --------------------------------------------------------------------------------------------
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        ' ファイル名の設定
        Dim strFileName As String = Text & Now.ToString("yyMMdd") & ".xls"

        ' 書出し失敗の場合、処理を終了
        If FileExport(dgvView, strFileName) = False Then Exit Sub

        ' メッセージ
        MessageBox.Show("デスクトップにExcelファイル " & strFileName & " を出力しました。", "エクスポート")
    End Sub

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' OKボタンをクリックした場合の処理
    ''' </summary>
    ''' --------------------------------------------------------------------------------------------
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' 終了フラグの変更
        EndFlag = True

        ' 選択する行の設定
        _SelectRow = Nothing
        ' The filter is built from strIDName plus ID and the current row's cell, for example
        ' ItemID = 15. The value is inserted without quotes, so this form matches numeric ID
        ' columns. The lookup goes back to Table, so the row handed out belongs to the table.
        If strIDName <> "" AndAlso dgvView.CurrentRow IsNot Nothing Then
            Dim drBuf() As DataRow = Table.Select(strIDName & "ID = " & Convert.ToString(dgvView.CurrentRow.Cells(strIDName & "ID").Value))
            ' Takes the first matching row; with no match, indexing drBuf(0) raises an exception
            ' before DialogResult is set.
            _SelectRow = drBuf(0)
        End If
        ' OKの場合とする
        DialogResult = Windows.Forms.DialogResult.OK

        ' フォームを閉じる
        Me.Close()

    End Sub

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 外部に公開する行オブジェクト
    ''' </summary>
    ''' <remarks>読み取り専用</remarks>
    ''' --------------------------------------------------------------------------------------------
    Public ReadOnly Property SelectRow() As DataRow
        Get
            ' Stays Nothing in result mode and when OK is pressed without a current row, because
            ' btnOK_Click clears it first.
            Return _SelectRow
        End Get
    End Property
End Class
