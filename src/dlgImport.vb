' Imports a CSV file into the master table named in the dialog title: customer, size or region
' rows are inserted, and price rows update existing prices. Once the form is shown, OpenFile reads
' the file through the OLE DB text driver into xTable, writing a temporary schema.ini to do so,
' and SetdgvView renames and binds the columns. The import button then runs the field checks and,
' except for prices, the duplicate checks against the file and the database, before ImportDatabase
' writes the rows. Every step finds its category by removing the "インポート - " prefix from Me.Text,
' and EndFlag must be set before each programmatic Close.
Imports System.Data.OleDb

Public Class dlgImport

#Region "変数"

    Dim xFilePath As String '開いているファイルのディレクトリ
    Dim xFileName As String '開いているファイルのファイル名
    Dim xTable As DataTable '開いているファイルのデータテーブル
    ''' <summary>
    ''' Stays Nothing when the folder had no schema.ini before the import; DeleteSchema uses that to
    ''' choose between deleting the file and writing these bytes back.
    ''' </summary>
    Dim xSchema() As Byte 'CSVフォルダに元からあるschema.iniファイルの内容

    ''' <summary>
    ''' FormClosing cancels every user-initiated close while this is False, which includes
    ''' Me.Close() calls in this code, so each code path sets it to True just before closing.
    ''' </summary>
    Dim EndFlag As Boolean

#End Region

#Region "フォームロードイベント"

    ''' <summary>
    ''' The title becomes "インポート - " plus the category text, e.g. "インポート - 顧客", and the rest of the
    ''' class recovers the category by stripping that prefix, so the title format must stay as it
    ''' is.
    ''' </summary>
    Sub New(ByVal dlg As dlgSetup)
        MyBase.New()
        EndFlag = False
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Text = "インポート - " & dlg.cbCategory.Text
    End Sub

    Private Sub dlgImport_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' OpenFile may close the dialog, which Mono allows only once its modal loop runs, so it runs from there.
        BeginInvoke(New MethodInvoker(AddressOf OpenFile))
    End Sub

    Private Sub dlgImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Blocks closing through the title bar or Alt+F4, so the dialog only ends through the
        ' buttons or a failed step, each of which sets EndFlag first.
        If e.CloseReason = CloseReason.UserClosing And EndFlag = False Then e.Cancel = True
    End Sub

    Private Sub dlgImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes the form once it has closed, so an instance cannot be shown a second time; the
        ' caller needs a new one for each import.
        Me.Dispose()
    End Sub

#End Region

#Region "ボタンイベント"

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim ErrorTable As DataTable = GetErrorTable()

        ' データチェック
        ImportDataCheck(ErrorTable)

        If ErrorTable.Rows.Count <> 0 Then
            ' エラーがある場合
            ShowdlgImportInfo(ErrorTable)
        Else

            ' For example, the title "インポート - サイズ" gives "サイズマスタ". Price rows are updates keyed by
            ' IDs and not new master entries, so they skip both duplicate checks.
            Dim strMasterName As String = Me.Text.Replace("インポート - ", "") & "マスタ"
            ' 重複確認
            If strMasterName <> "料金マスタ" Then
                ' Both checks add to the same error table, and it is inspected only after both
                ' have run, so all duplicate errors are shown together.
                OverlapData(ErrorTable)
                OverlapDatabase(ErrorTable, strMasterName)
                If ErrorTable.Rows.Count <> 0 Then
                    ' エラーがある場合
                    ShowdlgImportInfo(ErrorTable)
                    Exit Sub
                End If
            End If

            ImportDatabase(strMasterName)
            ' The count is the number of rows left in xTable after CheckxTableRow cut off the file
            ' at its first blank row.
            MessageBox.Show(xTable.Rows.Count.ToString & " 件の" & Me.Text.Replace("インポート - ", "") & "をインポートしました。", "インポート完了")

            EndFlag = True
            Me.DialogResult = DialogResult.OK
            Me.Close()

        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' データインポート画面を閉じる
        EndFlag = True
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#Region "ファイル"

    ' 表示DataGridViewの生成
    Private Sub SetdgvView()
        ' The names come from the database table with ID columns left out, in database order, and
        ' the CSV columns are matched to them by position.
        Dim ColumnName() As String = GetColumnName()

        ' dgvView.DataSourceのCSVデータのカラム名設定
        For i As Integer = xTable.Columns.Count To ColumnName.Length - 1
            xTable.Columns.Add("", GetType(String))
        Next
        For i As Integer = xTable.Columns.Count - 1 To ColumnName.Length Step -1
            xTable.Columns.RemoveAt(i)
        Next
        ' The mapping is purely positional, so a CSV whose columns are in a different order ends
        ' up with its values under the wrong names.
        For i As Integer = 0 To ColumnName.Length - 1
            xTable.Columns(i).ColumnName = ColumnName(i)
        Next

        ' 料金に限り追加するカラム（代入している 顧客マスタ.顧客ID, サイズマスタ.サイズID, 地域マスタ.地域ID）
        If Me.Text.Contains("料金") Then
            ' These columns are filled by ImportDataCheck from name lookups and feed the WHERE
            ' clause of the price UPDATE.
            xTable.Columns.Add("顧客ID", GetType(Integer))
            xTable.Columns.Add("サイズID", GetType(Integer))
            xTable.Columns.Add("地域ID", GetType(String))
        End If

        ' 表示するDataGridView
        dgvView.DataSource = xTable

        ' データグリッドビューのカラムの設定
        For i As Integer = 0 To dgvView.Columns.Count - 1
            ' SetdgvViewColumn runs before the visibility test, so the current cell lands on the
            ' first column still visible after it, in row 0, and only when rows exist.
            SetdgvViewColumn(dgvView.Columns(i))
            If dgvView.Rows.Count <> 0 And dgvView.CurrentCell Is Nothing And dgvView.Columns(i).Visible = True Then
                dgvView.CurrentCell = dgvView.Rows(0).Cells(i)
            End If
        Next
    End Sub

    ' ファイルを開く
    Private Sub OpenFile()
        ' ファイルを開く
        Dim myOpenFileDialog As New OpenFileDialog
        myOpenFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        myOpenFileDialog.Filter = "csvファイル(*.csv)|*.csv|すべてのファイル(*.*)|*.*"
        myOpenFileDialog.FilterIndex = 1
        myOpenFileDialog.Title = "ファイルを開く"
        myOpenFileDialog.RestoreDirectory = True
        myOpenFileDialog.CheckFileExists = True
        myOpenFileDialog.CheckPathExists = True
        ' Cancelling the file picker closes the whole dialog, so the import is never shown without
        ' data.
        If myOpenFileDialog.ShowDialog() = DialogResult.Cancel Then
            EndFlag = True
            Me.Close()
        Else

            xFilePath = IO.Path.GetDirectoryName(myOpenFileDialog.FileName)
            xFileName = IO.Path.GetFileName(myOpenFileDialog.FileName)

            ' The file name is placed inside the SELECT's square brackets and as the schema.ini
            ' section name, so IsAlphanumericChar has to accept it first.
            If IsAlphanumericChar(IO.Path.GetFileNameWithoutExtension(xFileName)) = False Then
                MessageBox.Show("インポートするファイルは、ファイル名が半角英数字である必要があります。", "インポートエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EndFlag = True
                Me.Close()
                Exit Sub
            End If

            ' ファイルが使用中かどうか
            Try
                ' Opening for write and closing at once writes nothing, but it throws if another
                ' program holds the file open, for example a spreadsheet that has it open.
                Using fs As System.IO.FileStream = System.IO.File.OpenWrite(xFilePath & "\" & xFileName)
                End Using
            Catch ex As Exception
                MessageBox.Show("このファイルは現在使用中の可能性があります。取り込みたいファイルを閉じ、再度インポートを行ってください。", "インポートエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EndFlag = True
                Me.Close()
                Exit Sub
            End Try

            ' 元からあるschema.iniファイルは、読み込みの後で元に戻す
            If IO.File.Exists(xFilePath & "\schema.ini") Then xSchema = IO.File.ReadAllBytes(xFilePath & "\schema.ini")

            ' データベースのデータテーブルに値を代入する
            Try
                Using myConnection As New System.Data.OleDb.OleDbConnection
                    Using myCommand As OleDbCommand = myConnection.CreateCommand()
                        Using myAdapter As New OleDbDataAdapter(myCommand)

                            ' The Data Source is the folder and the file name serves as the table
                            ' name; HDR=No makes the first line count as data, not as headers.
                            myConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & xFilePath & ";Extended Properties=""text;HDR=No;FMT=Delimited"""
                            myCommand.CommandText = "SELECT * FROM [" & xFileName & "]"
                            xTable = New DataTable
                            ' This first fill only finds out how many columns the driver sees;
                            ' CreateSchema needs that count.
                            myAdapter.Fill(xTable)

                            CreateSchema() 'schema.iniファイル作成
                            xTable = New DataTable
                            ' The re-read follows the new schema.ini, so every column arrives as
                            ' text named C1..Cn. The Length checks in ImportDataCheck rely on
                            ' these string values.
                            myAdapter.Fill(xTable) 'schema.iniファイルに基づき、カラム名を作成
                            CheckxTableRow() 'xTable調整

                        End Using
                    End Using
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EndFlag = True
                Me.Close()
                Exit Sub
            Finally
                ' Runs on success and failure alike; a schema.ini that was there before gets its
                ' contents back.
                DeleteSchema()
            End Try

            ' Reached only on success, because the Catch block exits the method after closing the
            ' dialog.
            SetdgvView() 'データグリッドビュー生成

        End If
    End Sub

    ' schemaファイル作成
    Private Sub CreateSchema()
        ' For a file a1.csv with three columns this produces section [a1.csv],
        ' ColNameHeader=False, Format=CSVDelimited, then Col1=C1 Char through Col3=C3 Char.
        Dim INIString As String = "[" & xFileName & "]" & vbCrLf & "ColNameHeader=False" & vbCrLf & "Format=CSVDelimited" & vbCrLf
        For i As Integer = 0 To xTable.Columns.Count - 1
            INIString &= "Col" & (i + 1).ToString & "=C" & (i + 1).ToString & " Char" & vbCrLf
        Next
        ' Overwrites any existing schema.ini; its old contents were saved in xSchema before the
        ' first fill.
        IO.File.WriteAllText(xFilePath & "\schema.ini", INIString)
    End Sub

    ' schemaファイル削除
    Private Sub DeleteSchema()
        ' Nothing means no schema.ini existed before, so the one CreateSchema wrote is deleted;
        ' otherwise the saved bytes are written back.
        If xSchema Is Nothing Then
            IO.File.Delete(xFilePath & "\schema.ini")
        Else
            IO.File.WriteAllBytes(xFilePath & "\schema.ini", xSchema)
        End If
    End Sub

    ' 最初の空行から後ろの行を全て削除
    Private Sub CheckxTableRow()
        For Each myDataRow As DataRow In xTable.Rows
            Dim strData As String = ""
            For i As Integer = 0 To xTable.Columns.Count - 1
                ' Convert.ToString turns DBNull into "", so a row counts as blank only when every
                ' cell is null or empty.
                strData &= Convert.ToString(myDataRow(i))
            Next
            If strData <> "" Then
            Else
                ' Deletes from the last row back to the blank row, inclusive. For 10 rows with row
                ' index 4 blank, indices 9 down to 4 go and 4 rows remain. The filled rows are
                ' Unchanged, so Delete only marks them and the loop is left at once.
                For j As Integer = xTable.Rows.Count - 1 To xTable.Rows.IndexOf(myDataRow) Step -1
                    xTable.Rows(j).Delete()
                Next
                Exit For
            End If
        Next
        ' Removes the rows that Delete marked, so later Rows.Count and IndexOf calls see only the
        ' kept rows.
        xTable.AcceptChanges()
    End Sub

    ' カラム名取得
    Private Function GetColumnName() As String()
        ' Starts with one slot, so if every column name contains "ID" the result is a
        ' single-element array holding Nothing.
        Dim ColumnName(0) As String

        Dim ColumnNameTable As New DataTable
        Using myConnectionMaster As New OleDbConnection(Provider)
            Using myCommandMaster As OleDbCommand = myConnectionMaster.CreateCommand()
                Using myAdapterMaster As New OleDbDataAdapter(myCommandMaster)
                    ' The whole table is filled, but only its column schema is used below.
                    myCommandMaster.CommandText = "SELECT * FROM " & Me.Text.Replace("インポート - ", "") & "マスタ"
                    ' 料金テーブルの場合
                    If Me.Text.Contains("料金") Then
                        ' For prices the query becomes "SELECT * FROM 料金情報", so the column layout
                        ' comes from that table.
                        myCommandMaster.CommandText = myCommandMaster.CommandText.Replace("マスタ", "情報")
                    End If
                    myAdapterMaster.Fill(ColumnNameTable)
                End Using
            End Using
        End Using

        Dim i As Integer = 0
        For Each tmpColumn As DataColumn In ColumnNameTable.Columns
            Dim tmpColumnName As String = tmpColumn.ColumnName
            ' 料金、かつ、顧客IDの場合は顧客に変更
            If Me.Text.Contains("料金") And tmpColumnName = "顧客ID" Then
                tmpColumnName = "顧客"
            End If

            ' ID無しカラム取得
            If tmpColumnName.Contains("ID") Then

            Else
                ReDim Preserve ColumnName(i)
                ColumnName(i) = tmpColumnName
                i = i + 1
            End If
        Next

        Return ColumnName
    End Function

#End Region

#Region "表示・共通データ作成関数"

    ' エラー内容を表示する
    Private Sub ShowdlgImportInfo(ByVal Table As DataTable)
        Dim f As New dlgSelectObject(Table)
        ' Whatever the user does in the error view, the import dialog then closes, and
        ' DialogResult stays unset, which a closed modal form reports as Cancel.
        f.ShowDialog(Me)

        ' データインポート画面を閉じる
        EndFlag = True
        Me.Close()
    End Sub

    ' エラー用データテーブル作成
    Private Function GetErrorTable() As DataTable
        Dim ErrorTable As New DataTable
        ErrorTable.Columns.Add("エラー箇所", GetType(String))
        ErrorTable.Columns.Add("エラー内容", GetType(String))
        Return ErrorTable
    End Function

    ' プログレスバーリセット用関数
    Private Sub ResetpbInfo(ByVal strInfo As String, ByVal Count As Integer)
        lblInfo.Text = strInfo
        ' Repaints the label at once, because the checks and imports run on the UI thread without
        ' processing messages in between.
        lblInfo.Refresh()
        pbInfo.Minimum = 0
        pbInfo.Maximum = Count
        pbInfo.Value = 0
    End Sub
#End Region

#Region "データチェック関数"

    ' データベースのカラム名とcsvのカラム名は一致するか
    Private Function CheckData(ByVal ColumnName As String) As Boolean
        ' Returns True only for the columns that must be unique for the current category; for
        ' prices nothing qualifies, so both duplicate checks would skip every column.
        Dim strMasterName As String = Me.Text.Replace("インポート - ", "")
        If strMasterName = "顧客" Then
            If ColumnName = "顧客CD" Or ColumnName = "顧客" Then
                Return True
            End If
        ElseIf strMasterName = "サイズ" Then
            If ColumnName = "サイズ" Then
                Return True
            End If
        ElseIf strMasterName = "地域" Then
            If ColumnName = "地域" Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region "コマンドテキスト作成関数"

    ' コマンドテキスト作成関数
    Private Function CreateCommandText(ByVal strMasterName As String, ByVal Row As DataRow) As String
        Dim CommandText As String = ""
        If strMasterName = "顧客マスタ" Then
            ' The OLE DB placeholders are positional, so ImportDatabase must add parameters in
            ' this column order.
            CommandText = "INSERT INTO 顧客マスタ (顧客CD, 顧客) VALUES (?, ?)"
        ElseIf strMasterName = "サイズマスタ" Then
            CommandText = "INSERT INTO サイズマスタ (サイズ) VALUES (?)"
        ElseIf strMasterName = "地域マスタ" Then
            CommandText = "INSERT INTO 地域マスタ (地域) VALUES (?)"
        ElseIf strMasterName = "料金マスタ" Then

        End If
        Return CommandText
    End Function

#End Region

#Region "データチェック"

    ' データチェック確認メソッド
    Private Sub ImportDataCheck(ByVal ErrorTable As DataTable)
        'プログレスバーリセット
        ResetpbInfo("データチェック中...", xTable.Rows.Count)

        For Each xTableRow As DataRow In xTable.Rows

            Dim strMasterID As String

            ' 1行分
            For i As Integer = 0 To xTable.Columns.Count - 1

                Dim strColumnName As String = xTable.Columns(i).ColumnName

                ' 必須入力チェック
                Select Case strColumnName
                    Case "顧客CD", "顧客", "サイズ", "地域"
                        ' The required check only applies to columns visible in the grid, and
                        ' error labels are 1-based, so the first data row is "1行目".
                        If dgvView.Columns(xTable.Columns(i).ColumnName).Visible = True And xTableRow(i) Is DBNull.Value Then
                            ErrorTable.Rows.Add( _
                                xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                                xTable.Columns(i).ColumnName & " は必須入力項目です。" _
                                )
                        End If
                End Select

                If xTableRow(i) IsNot DBNull.Value Then

                    Select Case xTable.Columns(i).ColumnName

                        ' 文字数チェック
                        Case "顧客", "サイズ", "地域"
                            ' Length is called late-bound on the cell; it works because these
                            ' columns hold strings from the all-Char schema.
                            If xTableRow(i).Length > 255 Then
                                ErrorTable.Rows.Add( _
                                    xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                                    xTable.Columns(i).ColumnName & " は255文字以内で入力してください。" _
                                    )
                            End If

                        Case "顧客CD"
                            ' 顧客CD must be exactly 5 characters, and the integer check below also
                            ' requires digits, e.g. "00123".
                            If xTableRow(i).Length <> 5 Then
                                ErrorTable.Rows.Add( _
                                    xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                                    xTable.Columns(i).ColumnName & " は5文字で入力してください。" _
                                    )
                            End If

                    End Select

                    ' 整数チェック
                    Select Case xTable.Columns(i).ColumnName

                        Case "顧客CD", "料金"
                            If IsInteger(xTableRow(i)) = False Then
                                ErrorTable.Rows.Add( _
                                    xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                                    xTable.Columns(i).ColumnName & " は半角数字で入力してください。" _
                                    )
                            End If

                    End Select

                    ' 使用できない文字が含まれているか
                    If Convert.ToString(xTableRow(i)).Contains("'") Then
                        ErrorTable.Rows.Add( _
                            xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                            "シングルクォーテーション（'）は入力はできません。" _
                        )
                    End If

                End If

            Next

            ' 料金のみID取得
            If Me.Text.Contains("料金") Then
                ' GetIDfromName returns "" both for an empty name and for a name not found, so
                ' either case is reported as not registered.
                strMasterID = GetIDfromName("顧客", Convert.ToString(xTableRow("顧客")))
                If strMasterID = "" Then
                    ErrorTable.Rows.Add( _
                        xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                        "顧客が登録されていません。" _
                        )
                Else
                    ' The found ID is stored in the extra column added by SetdgvView and later
                    ' used in the price UPDATE.
                    xTableRow("顧客ID") = strMasterID
                End If
                strMasterID = GetIDfromName("サイズ", Convert.ToString(xTableRow("サイズ")))
                If strMasterID = "" Then
                    ErrorTable.Rows.Add( _
                        xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                        "サイズが登録されていません。" _
                        )
                Else
                    xTableRow("サイズID") = strMasterID
                End If
                strMasterID = GetIDfromName("地域", Convert.ToString(xTableRow("地域")))
                If strMasterID = "" Then
                    ErrorTable.Rows.Add( _
                        xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                        "地域が登録されていません。" _
                        )
                Else
                    xTableRow("地域ID") = strMasterID
                End If
            End If

            pbInfo.Value += 1
        Next
    End Sub

#End Region

#Region "重複確認"

    ' 重複確認メソッド
    Private Sub OverlapData(ByRef ErrorTable As DataTable)
        'プログレスバーリセット
        ResetpbInfo("データ重複確認中...", xTable.Rows.Count)

        For Each xTableRow As DataRow In xTable.Rows
            ' The copy keeps xTable's row order, so row indexes in the copy and in xTable refer to
            ' the same CSV line.
            Dim xTableCopy As DataTable = xTable.Copy()
            '一行分
            For i As Integer = 0 To xTable.Columns.Count - 1
                ' データベースのカラム名とcsvのカラム名は一致するか
                If CheckData(xTable.Columns(i).ColumnName) = False Then
                    Continue For
                End If
                ' 重複確認
                Dim tmpColumnsName As String = xTable.Columns(i).ColumnName
                ' Finds every row with the same value in this column, the current row included, so
                ' more than one match means a duplicate.
                Dim tmpData() As DataRow = xTableCopy.Select(tmpColumnsName & " = '" & xTableRow(i).ToString & "'")
                If tmpData.Length > 1 Then
                    For Each tmpDataRow As DataRow In tmpData
                        If xTable.Rows.IndexOf(xTableRow) <> xTableCopy.Rows.IndexOf(tmpDataRow) Then
                            ErrorTable.Rows.Add( _
                                xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                                tmpColumnsName & " が " & (xTableCopy.Rows.IndexOf(tmpDataRow) + 1).ToString & " 行目と重複しています。" _
                                )
                        End If
                    Next
                End If
            Next
            pbInfo.Value += 1
        Next
    End Sub

    ' データベース確認メソッド
    Private Sub OverlapDatabase(ByRef ErrorTable As DataTable, ByVal strMasterName As String)
        'プログレスバーリセット
        ResetpbInfo("データベース重複確認中...", xTable.Rows.Count)

        ' GetTable gives the existing master rows that the CSV values are compared with.
        Dim MasterTable As DataTable = GetTable(Me.Text.Replace("インポート - ", "") & "マスタ")

        Using myConnection As New OleDbConnection(Provider)
            Using myCommand As OleDbCommand = myConnection.CreateCommand()

                For Each xTableRow As DataRow In xTable.Rows
                    For Each xTableColumn As DataColumn In xTable.Columns
                        ' データベースのカラム名とcsvのカラム名は一致するか
                        If CheckData(xTableColumn.ColumnName) = False Then
                            Continue For
                        End If
                        ' 既存データと重複していないか
                        Dim tmpData As String = xTableRow.Item(xTableColumn.ColumnName)
                        ' The value goes between single quotes, which is why ImportDataCheck
                        ' rejects quotes before this runs.
                        Dim tmpDataRow() As DataRow = MasterTable.Select(xTableColumn.ColumnName & " = '" & tmpData & "'")
                        ' An error is added when exactly one existing master row has the same
                        ' value in this column.
                        If tmpDataRow.Length = 1 Then
                            ErrorTable.Rows.Add( _
                                xTable.Rows.IndexOf(xTableRow) + 1 & "行目", _
                                xTableColumn.ColumnName & " " & tmpData & " は既に登録されています。" _
                            )
                        End If
                    Next
                    pbInfo.Value += 1
                Next
            End Using
        End Using
    End Sub

#End Region

#Region "インポート"

    ' インポートメソッド
    Private Sub ImportDatabase(ByVal strMasterName As String)
        'プログレスバーリセット
        ResetpbInfo("インポート中...", xTable.Rows.Count)

        Using myConnection As New OleDbConnection(Provider)
            Using myCommand As OleDbCommand = myConnection.CreateCommand()
                ' All rows are written over one open connection and without a transaction, so rows
                ' written before a failing row stay in the database.
                myConnection.Open()
                For Each xTableRow As DataRow In xTable.Rows
                    myCommand.Parameters.Clear()
                    If strMasterName = "料金マスタ" Then
                        ' Updates the existing price for the customer, size and region IDs; a
                        ' combination with no row updates nothing and raises no error.
                        myCommand.CommandText = "UPDATE 料金マスタ SET 料金 = ? WHERE 顧客ID = ? AND サイズID = ? AND 地域ID = ?"
                        myCommand.Parameters.AddWithValue("@料金", xTableRow.Item("料金"))
                        myCommand.Parameters.AddWithValue("@顧客ID", xTableRow.Item("顧客ID"))
                        myCommand.Parameters.AddWithValue("@サイズID", xTableRow.Item("サイズID"))
                        myCommand.Parameters.AddWithValue("@地域ID", xTableRow.Item("地域ID"))
                        myCommand.ExecuteNonQuery()
                    Else
                        myCommand.CommandText = CreateCommandText(strMasterName, xTableRow)
                        If strMasterName = "顧客マスタ" Then
                            myCommand.Parameters.AddWithValue("@顧客CD", xTableRow.Item("顧客CD"))
                            myCommand.Parameters.AddWithValue("@顧客", xTableRow.Item("顧客"))
                        ElseIf strMasterName = "サイズマスタ" Then
                            myCommand.Parameters.AddWithValue("@サイズ", xTableRow.Item("サイズ"))
                        ElseIf strMasterName = "地域マスタ" Then
                            myCommand.Parameters.AddWithValue("@地域", xTableRow.Item("地域"))
                        End If
                        myCommand.ExecuteNonQuery()
                        myCommand.Parameters.Clear()

                        ' GetIdentity runs on the same open connection straight after the insert,
                        ' and its result, with the category, goes to AddPriceInfo.
                        Dim strID As String = GetIdentity(myConnection)
                        AddPriceInfo(Me.Text.Replace("インポート - ", ""), strID)
                    End If

                    pbInfo.Value += 1
                Next
                myConnection.Close()
            End Using
        End Using
    End Sub

    ' 名称からIDを取得
    Private Function GetIDfromName(ByVal strMaster As String, ByVal strName As String) As String
        ' An empty name returns "" without opening a connection.
        If strName = "" Then
            Return ""
        Else
            Dim Result As String
            Using myConnection As New OleDbConnection(Provider)
                Using myCommand As OleDbCommand = myConnection.CreateCommand()
                    myConnection.Open()
                    ' Only the table and column names are joined into the SQL, taken from fixed
                    ' category words; the name itself is passed as a parameter.
                    myCommand.CommandText = "SELECT " & strMaster & "ID FROM " & strMaster & "マスタ WHERE " & strMaster & " = ?"
                    myCommand.Parameters.AddWithValue("@Name", strName)
                    ' ExecuteScalar returns Nothing when no row matches, and Convert.ToString
                    ' makes that ""; with several matches the first row's ID is used.
                    Result = Convert.ToString(myCommand.ExecuteScalar())
                    myConnection.Close()
                End Using
            End Using
            Return Result
        End If
    End Function


#End Region

End Class
