''' <summary>
''' Shared helpers for a database-backed Windows Forms program: opening the help page, checking a
''' signed license key, reading whole tables and the last identity through OLE DB, validating text,
''' styling grid columns, preparing values for SQL, seeding price rows and exporting a grid to an
''' Excel workbook. The database routines open connections from the Provider connection string, so
''' it must be set before any of them is called. AddPriceInfo reads the client, size and region
''' masters through GetTable, then inserts price rows pairing a new ID with every combination of the
''' other two. Columns hidden by SetdgvViewColumn are also left out by FileExport, since it skips
''' invisible columns.
''' </summary>
Module MainModule
#Region "共通"

    ''' <summary>
    ''' Connection string for the program's database; GetTable and AddPriceInfo open each of their
    ''' connections from it.
    ''' </summary>
    Public Provider As String
    Public strDataPath As String       'データベースファイルのパス

    ' ヘルプのホームページを開く
    Public Sub LoadHelp()
        Try
            Dim strHelp As String = "http://www.manual.example/MS/Help/Help.html"
            ' Mono's shell hands no address to the desktop: its opener, xdg-open, takes it as Windows' shell does
            If Type.GetType("Mono.Runtime") IsNot Nothing Then Process.Start("xdg-open", strHelp) Else Process.Start(strHelp)
        Catch Ex As System.ComponentModel.Win32Exception When Ex.ErrorCode = -2147467259
            MessageBox.Show(Ex.Message)
        Catch Ex As System.ComponentModel.Win32Exception
            MessageBox.Show(Ex.Message)
        End Try
    End Sub

    ' ライセンスキーの確認
    Function KeyCheck(ByVal strType As String) As Boolean
        ' The key is the maker's RSA signature of the type, the software ID and the user ID. Only the public
        ' half of the maker's key is here, so a key can be checked but not made.
        If strType <> "U" Then Return False

        Dim rsa As New System.Security.Cryptography.RSACryptoServiceProvider()
        rsa.FromXmlString("<RSAKeyValue><Modulus>02xQxbW/fw+4B9CZfCo+YVIMVIfMM1BDUw9W8+3ENaCmwO45AEMeCW0kwKx+HfTD8Zy7nb2nK+ibBW09xKuqfbL4scZT7ylaN4uE3sRMGeRR7xMSeZ9I1tMGm9f2y/CogcEp3BWdQFf21QEblCPsbvU/Md1AI1J2UQSWyT6e+xk=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>")
        ' The signed text is the type, software ID and user ID joined by colons, as in
        ' U:<SoftwareID>:<UserID>, so a change to any part, even in spelling or case, makes the
        ' stored key fail.
        Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(strType & ":" & Settings.Instance.SoftwareID & ":" & Settings.Instance.UserID)
        Try
            ' VerifyData hashes the bytes with SHA-256 and checks the decoded key against that
            ' hash with the public key; a signature that does not match returns False without an
            ' exception.
            Return rsa.VerifyData(data, "SHA256", Convert.FromBase64String(Settings.Instance.UserKey))
        Catch ex As Exception
            ' A key that is not a signature at all (empty, not Base64, of another length) does not fit.
            Return False
        End Try
    End Function

#End Region


#Region "各種プロパティ設定"

    ' IDの最後の値を返す
    Function GetIdentity(ByVal Cn As OleDb.OleDbConnection) As Integer
        ' @@IDENTITY is kept per connection, so Cn must be the open connection that ran the
        ' INSERT; another connection does not give that row's ID.
        Dim Cmd As New OleDb.OleDbCommand("SELECT @@IDENTITY", Cn)
        Return CInt(Cmd.ExecuteScalar())
    End Function

    ' 任意のテーブルデータをビューするテーブルを取得
    Function GetTable(ByVal strTableName As String) As DataTable
        ' The connection is never opened here: Fill opens it for the query and closes it again,
        ' and the Using blocks dispose everything once the table is returned.
        Using Cn As New OleDb.OleDbConnection(Provider)
            Using Cmd As OleDb.OleDbCommand = Cn.CreateCommand()
                Using da As New OleDb.OleDbDataAdapter(Cmd)
                    Dim dt As New DataTable()
                    ' The name goes into the SQL exactly as given, so it must already be a valid
                    ' table name in the database.
                    Cmd.CommandText = "SELECT * FROM " & strTableName
                    da.Fill(dt)
                    Return dt
                End Using
            End Using
        End Using

    End Function

#End Region


#Region "英数字チェック"

    ' 英数字か確認
    Function IsAlphanumericChar(ByVal Value As String) As Boolean
        ' 文字種チェック（英数字のみチェック）
        If System.Text.RegularExpressions.Regex.IsMatch(Value, "^[a-zA-Z0-9]+$") Then
            Return True
        End If
        Return False
    End Function


    '-------------------------
    ' 整数か確認
    Function IsInteger(ByVal buf As String) As Boolean
        Dim i As Integer

        If buf = "" Then Return False

        ' Each character is tested alone with IsNumeric, so "123" is True and "12a" returns False
        ' at the third character; the whole string is never parsed, so a 20-digit string passes
        ' although it would overflow Integer.
        For i = 0 To buf.Length - 1

            If IsNumeric(Mid(buf, i + 1, 1)) = False Then
                Return False
            End If

        Next

        Return True

    End Function


#End Region


#Region "共通ルーチン"

    ' データグリッドビューのカラムのプロパティを設定
    Sub SetdgvViewColumn(ByRef dgvViewColumn As DataGridViewColumn)
        ' Columns are matched by name; a column with any other name keeps the settings it already
        ' has.
        Select Case dgvViewColumn.Name
            Case "料金ID", "顧客ID", "サイズID", "地域ID"
                dgvViewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvViewColumn.Width = 60
                ' ID columns stay in the grid's data but are hidden, which also keeps them out of
                ' FileExport.
                dgvViewColumn.Visible = False
                dgvViewColumn.ReadOnly = True
            Case "サイズ", "地域"
                dgvViewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                dgvViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                dgvViewColumn.Width = 100
                dgvViewColumn.ReadOnly = True
            Case "料金", "数量", "小計"
                dgvViewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvViewColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                dgvViewColumn.Width = 50
                If dgvViewColumn.Name = "小計" Then
                    dgvViewColumn.Width = 80
                End If

                ' Only 数量 stays editable and shows 0 when empty; 料金 and 小計 become read-only, use
                ' the "c" currency format of the current culture and show \0 as their empty text.
                If dgvViewColumn.Name = "数量" Then
                    dgvViewColumn.DefaultCellStyle.NullValue = "0"
                Else
                    dgvViewColumn.ReadOnly = True
                    dgvViewColumn.DefaultCellStyle.NullValue = "\0"
                    dgvViewColumn.DefaultCellStyle.Format = "c"
                End If

            Case "x", "="
                dgvViewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvViewColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                dgvViewColumn.Width = 30
                dgvViewColumn.ReadOnly = True
                ' These columns hold no data of their own: an empty cell shows the column's name,
                ' so each row shows x or = in that column.
                dgvViewColumn.DefaultCellStyle.NullValue = dgvViewColumn.Name

            Case "エラー箇所"
                dgvViewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                dgvViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                dgvViewColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                dgvViewColumn.Width = 80

            Case "エラー内容"
                dgvViewColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                dgvViewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                dgvViewColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                dgvViewColumn.Width = 400

        End Select
    End Sub

    ' 値をチェックし必要ならシングルクォートで囲む
    Function GetDataString(ByVal strValue As String, ByVal strTableName As String) As String
        Dim strData As String = ""

        ' Values are quoted as text except the literal NULL and any value for table 料金, which go
        ' in bare: ("abc","顧客") gives 'abc', ("NULL","顧客") gives NULL and ("500","料金") gives 500.
        If strValue <> "NULL" And strTableName <> "料金" Then
            strData = "'" & strValue & "'"
        Else
            strData = strValue
        End If

        Return strData
    End Function

    ' 値が 空文字ならNULLを戻す
    Function SetTableValue(ByVal Value) As Object
        ' Convert.ToString turns Nothing and DBNull into "", so empty text, Nothing and DBNull all
        ' become DBNull.Value; any other value, even "0" or a space, is returned unchanged.
        If Convert.ToString(Value) = "" Then Return DBNull.Value

        Return Value
    End Function

    ' 顧客、サイズ、地域固有のデータにIDを付けた物をテーブルに追加
    Sub AddPriceInfo(ByVal strCategory As String, ByVal strID As String)
        ' The masters are read up front, each through its own connection, so the inserts pair the
        ' new ID with the rows as they stood at this moment.
        Dim dtClientMaster As DataTable = MainModule.GetTable("顧客マスタ")
        Dim dtSizeMaster As DataTable = MainModule.GetTable("サイズマスタ")
        Dim dtCityMaster As DataTable = MainModule.GetTable("地域マスタ")

        Using Cn As New OleDb.OleDbConnection(Provider)
            Using Cmd As OleDb.OleDbCommand = Cn.CreateCommand()
                Cn.Open()

                ' The new ID fills its own column and the other two masters are crossed: with 3
                ' sizes and 4 regions a new client gets 3 x 4 = 12 rows with only the three ID
                ' columns set. An unknown category inserts nothing.
                If strCategory = "顧客" Then

                    ' コマンドの設定
                    '   >> INSERT
                    '      >> 顧客ID (新規), サイズID, 地域ID
                    For Each dataSize As DataRow In dtSizeMaster.Rows
                        For Each dataCity As DataRow In dtCityMaster.Rows

                            Cmd.CommandText = "INSERT INTO 料金マスタ (顧客ID, サイズID, 地域ID) VALUES (?, ?, ?)"
                            ' The same command is reused, so its parameters are cleared for every
                            ' row; OLE DB binds the ? markers by position, so the AddWithValue
                            ' order must follow the column list and the names are only labels.
                            Cmd.Parameters.Clear()
                            Cmd.Parameters.AddWithValue("@顧客ID", strID)
                            Cmd.Parameters.AddWithValue("@サイズID", dataSize("サイズID").ToString)
                            Cmd.Parameters.AddWithValue("@地域ID", dataCity("地域ID").ToString)
                            Cmd.ExecuteNonQuery()

                        Next
                    Next

                ElseIf strCategory = "サイズ" Then

                    ' コマンドの設定
                    '   >> INSERT
                    '      >> 顧客ID, サイズID (新規), 地域ID
                    For Each dataClient As DataRow In dtClientMaster.Rows
                        For Each dataCity As DataRow In dtCityMaster.Rows

                            Cmd.CommandText = "INSERT INTO 料金マスタ (顧客ID, サイズID, 地域ID) VALUES (?, ?, ?)"
                            Cmd.Parameters.Clear()
                            Cmd.Parameters.AddWithValue("@顧客ID", dataClient("顧客ID").ToString)
                            Cmd.Parameters.AddWithValue("@サイズID", strID)
                            Cmd.Parameters.AddWithValue("@地域ID", dataCity("地域ID").ToString)
                            Cmd.ExecuteNonQuery()

                        Next
                    Next

                ElseIf strCategory = "地域" Then

                    ' コマンドの設定
                    '   >> INSERT
                    '      >> 顧客ID, サイズID, 地域ID (新規)
                    For Each dataClient As DataRow In dtClientMaster.Rows
                        For Each dataSize As DataRow In dtSizeMaster.Rows

                            Cmd.CommandText = "INSERT INTO 料金マスタ (顧客ID, サイズID, 地域ID) VALUES (?, ?, ?)"
                            Cmd.Parameters.Clear()
                            Cmd.Parameters.AddWithValue("@顧客ID", dataClient("顧客ID").ToString)
                            Cmd.Parameters.AddWithValue("@サイズID", dataSize("サイズID").ToString)
                            Cmd.Parameters.AddWithValue("@地域ID", strID)
                            Cmd.ExecuteNonQuery()

                        Next
                    Next

                End If

                Cn.Close()
            End Using
        End Using

    End Sub

#End Region


#Region "エクスポート"

    ' Excelファイルへのエクスポート
    Function FileExport(ByVal dgv As DataGridView, ByVal strFileName As String) As Boolean
        ' The file always goes to the user's desktop; True comes back only after every row is
        ' written, and each cancel or failed delete leaves with False, the Boolean default.
        Dim s_path As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & strFileName

        'デスクトップ上に作成する警告
        If MessageBox.Show("Excelファイルをデスクトップ上に作成します。", "エクスポート", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
            Exit Function
        End If

        '既に存在したときにメッセージを表示する警告
        If System.IO.File.Exists(s_path) Then
            If (MessageBox.Show(strFileName & " は既に存在します。上書きしますか？", "上書確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel) Then
                Exit Function
            End If

            'ファイルが存在するので削除してみる
            Try
                ' The old workbook is removed first so the export starts from a new file instead
                ' of meeting an existing Sheet1.
                System.IO.File.Delete(s_path)
            Catch ex As Exception
                ' Inside the Catch, Err holds the same exception, so Err.Description is its
                ' message.
                MessageBox.Show(Err.Description, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End Try
        End If

        Using Cn As New OleDb.OleDbConnection()
            Using Cmd As New OleDb.OleDbCommand()

                '指定ファイル（Excelファイル）の新規作成
                Cn.ConnectionString = _
                    "Provider=Microsoft.Jet.OLEDB.4.0; " & _
                    "Data Source=" & s_path & "; " & _
                    "Extended Properties=""Excel 8.0;HDR=YES;"""
                ' With the Jet provider and Excel 8.0 properties the workbook is used as a
                ' database, and HDR=YES makes the sheet's first row the column names, which is
                ' where the CREATE TABLE headers land.
                Cn.Open()

                'Excelコマンドの設定
                Cmd.Connection = Cn
                '列定義（ヘッダー行）
                Dim strCol As String = ""
                For Each col As DataGridViewColumn In dgv.Columns
                    If col.Visible = False Then
                        Continue For
                    Else
                        If strCol <> "" Then strCol &= ", "
                        ' Hidden columns are skipped here and in the row loop in the same order,
                        ' so each value lines up with its header. Every column is created as text;
                        ' brackets let headers such as x and = stand as column names.
                        strCol &= "[" & col.HeaderText & "] String"
                    End If
                Next

                Cmd.CommandText = "CREATE TABLE Sheet1 (" & strCol & ")"
                Cmd.ExecuteNonQuery()

                '列定義（明細行）
                strCol = strCol.Replace(" String", "")

                'データの出力
                For Each row As DataGridViewRow In dgv.Rows

                    Dim strRow As String = ""

                    For Each col As DataGridViewColumn In dgv.Columns
                        If col.Visible = False Then
                            Continue For
                        Else
                            If strRow <> "" Then strRow &= ", "
                            ' FormattedValue is written, so the file holds what the grid shows,
                            ' such as currency text and the x and = fillers; single quotes are
                            ' doubled so a value like it's stays one literal.
                            strRow &= "'" & Convert.ToString(row.Cells(col.Index).FormattedValue).Replace("'", "''") & "'"
                        End If
                    Next

                    ' One INSERT per grid row, using the header list from CREATE TABLE without its
                    ' type words, so the values match the columns in name and order.
                    Cmd.CommandText = "INSERT INTO Sheet1 (" & strCol & ") VALUES (" & strRow & ")"
                    Cmd.ExecuteNonQuery()

                Next

                Cn.Close()
            End Using
        End Using

        Return True

    End Function


#End Region


End Module
