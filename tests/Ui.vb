Imports System.Collections.Generic
Imports System.IO
Imports System.Linq

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program as a user would: a fresh profile, the start, and the modal windows (message boxes,
''' dialogs, the file dialog) that a step opens, each answered in turn.
''' </summary>
Friend Module Ui

    ' Texts of the message boxes answered so far
    Public ReadOnly Messages As New List(Of String)

    Public ReadOnly Property DataFile As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "メール便計算システム", "Data.mdb")
        End Get
    End Property

    Public ReadOnly Property Desktop As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        End Get
    End Property

    ' A profile on which the program has never run, as a new process sees it.
    Public Sub ClearProfile()
        For Each dir As String In {Path.GetDirectoryName(DataFile), Desktop,
                                   Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "メール便計算システム")}
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
        Next
        Directory.CreateDirectory(Desktop)
        ' The program copies the template from beside the exe it runs as, here the test host.
        Dim template As String = Path.Combine(Application.StartupPath, "Data.mdb")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data.mdb"), template, True)
        Settings.Instance = Nothing
        Messages.Clear()
    End Sub

    ' How many steps are running, one inside another's answer
    Private Depth As Integer

    ' Runs a step; each modal window it opens goes to the next answer. A window that no answer is left for is
    ' cancelled, and the step fails.
    Public Sub Run(ByVal stepAction As Action, ByVal ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim unexpected As New List(Of String)
        ' Only the windows that this step opens are its to answer.
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Depth += 1
        Dim level As Integer = Depth
        Dim top As Form = Nothing
        Dim ticks As Integer = 0
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                If level <> Depth Then Exit Sub
                ' The window on top, the one a user would answer, once it has stayed on top for a while (a
                ' dialog may open another as soon as it shows)
                Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                If f IsNot top Then
                    top = f
                    ticks = 0
                End If
                ticks += 1
                If f Is Nothing OrElse ticks < 3 OrElse Not seen.Add(f) Then Exit Sub
                If pending.Count = 0 Then
                    unexpected.Add(f.GetType().Name & " " & f.Text)
                    f.BeginInvoke(Sub() f.DialogResult = DialogResult.Cancel)
                Else
                    Dim answer As Action(Of Form) = pending.Dequeue()
                    ' An answer that does not fit the window cancels it, and the step fails.
                    f.BeginInvoke(Sub()
                                      Try
                                          answer(f)
                                      Catch ex As Exception
                                          unexpected.Add(f.GetType().Name & " " & f.Text & ": " & ex.Message)
                                          f.DialogResult = DialogResult.Cancel
                                      End Try
                                  End Sub)
                End If
            End Sub
        timer.Start()
        Try
            stepAction()
        Finally
            timer.Stop()
            timer.Dispose()
            Depth -= 1
        End Try
        Assert.Empty(unexpected)
        Assert.Empty(pending)
    End Sub

    ' Answers a message box with the given button, keeping its text.
    Public Function Press(ByVal result As DialogResult) As Action(Of Form)
        Return Sub(f)
                   Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                   f.DialogResult = result
               End Sub
    End Function

    ' Answers the file dialog with a file.
    Public Function Choose(ByVal fileName As String) As Action(Of Form)
        Return Sub(f)
                   Dim box As ComboBox = AllControls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   box.Text = fileName
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    Public Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ' Starts the program: frmMain, past the licence dialog through 試用.
    Public Function StartMain() As frmMain
        Dim main As New frmMain
        Run(Sub() main.Show(), Sub(f) CType(f, dlgLicenceKey).btnTrial.PerformClick())
        Return main
    End Function

    ' A started program whose database holds two customers, two sizes, two regions and every rate:
    ' 料金 = サイズID * 100 + 地域ID * 10.
    Public Sub Seed()
        ClearProfile()
        Using main As frmMain = StartMain()
        End Using
        For Each sql As String In {"INSERT INTO 顧客マスタ (顧客CD, 顧客) VALUES ('00001', '山田商店')",
                                   "INSERT INTO 顧客マスタ (顧客CD, 顧客) VALUES ('00002', '佐藤商事')",
                                   "INSERT INTO サイズマスタ (サイズ) VALUES ('A4')", "INSERT INTO サイズマスタ (サイズ) VALUES ('B5')",
                                   "INSERT INTO 地域マスタ (地域) VALUES ('東京')", "INSERT INTO 地域マスタ (地域) VALUES ('大阪')",
                                   "INSERT INTO 料金マスタ (顧客ID, サイズID, 地域ID, 料金) SELECT 顧客ID, サイズID, 地域ID, サイズID * 100 + 地域ID * 10 FROM 顧客マスタ, サイズマスタ, 地域マスタ"}
            Execute(sql)
        Next
        Settings.Instance = Nothing
    End Sub

    ' The setup dialog over the seeded database, as 設定 opens it, on a category
    Public Function OpenSetup(ByVal category As String) As dlgSetup
        Seed()
        Dim dlg As New dlgSetup
        dlg.Show()
        dlg.cbCategory.Text = category
        Return dlg
    End Function

    ' Types text into a cell and leaves it, as a user does with Enter.
    Public Sub Edit(ByVal grid As DataGridView, ByVal row As Integer, ByVal column As String, ByVal text As String, ByVal ParamArray answers() As Action(Of Form))
        grid.CurrentCell = grid.Rows(row).Cells(column)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        Run(Sub() grid.EndEdit(), answers)
    End Sub

    ' The values of a grid's column, row by row
    Public Function Column(ByVal grid As DataGridView, ByVal name As String) As Object()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(name).Value).ToArray()
    End Function

    ' Rows of a master or of 料金マスタ, as the program reads them
    Public Function Count(ByVal table As String, ByVal filter As String) As Integer
        Return GetTable(table).Select(filter).Length
    End Function

    ' Runs SQL on the program's database through the OleDb provider that the program uses (the stand-in
    ' compiled into it, else System.Data's).
    Public Sub Execute(ByVal sql As String)
        Dim name As String = "System.Data.OleDb.OleDbConnection"
        Dim type As Type = If(GetType(frmMain).Assembly.GetType(name), GetType(DataTable).Assembly.GetType(name))
        Using cn As Object = Activator.CreateInstance(type, Provider)
            cn.Open()
            Dim cmd As Object = cn.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Module
