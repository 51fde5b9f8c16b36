' Stand-in for Jet's text and Excel 8.0 drivers, part of the System.Data.OleDb stand-in in OleDb.vb (off
' Windows only). The text driver reads a CSV file of the Data Source folder as a table, named and typed by
' schema.ini; the Excel driver writes the CREATE TABLE and INSERT INTO commands of MainModule.FileExport into
' an Excel 97-2003 workbook through NPOI (HSSF).
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO
Imports NPOI.HSSF.UserModel

Namespace Global.System.Data.OleDb

    Friend Module JetText

        ' "SELECT * FROM [name.csv]": HDR=No, so every line is a row; an empty field is DBNull. Columns are
        ' named by the file's section of schema.ini (ColN=Name Type), else F1, F2, ...
        Function Fill(ByVal folder As String, ByVal commandText As String, ByVal dataTable As DataTable) As Integer
            Dim fileName As String = Regex.Match(commandText, "\[(.+)\]").Groups(1).Value
            Dim names As New List(Of String)
            Dim schema As String = Path.Combine(folder, "schema.ini")
            If File.Exists(schema) Then
                Dim section As String = ""
                For Each line As String In File.ReadAllLines(schema)
                    If line.StartsWith("[") Then section = line.Trim("["c, "]"c)
                    Dim col As Match = Regex.Match(line, "^Col\d+=(\S+)")
                    If section = fileName AndAlso col.Success Then names.Add(col.Groups(1).Value)
                Next
            End If

            Dim rows As New List(Of String())
            ' Jet reads the system's ANSI code page; this system's text is UTF-8.
            For Each line As String In File.ReadAllLines(Path.Combine(folder, fileName), Text.Encoding.UTF8)
                Using parser As New TextFieldParser(New StringReader(line))
                    parser.SetDelimiters(",")
                    ' An empty line, or one of spaces, is a row of empty fields.
                    rows.Add(If(parser.ReadFields(), New String() {}))
                End Using
            Next
            If names.Count = 0 Then
                For Each fields As String() In rows
                    While names.Count < fields.Length
                        names.Add("F" & (names.Count + 1))
                    End While
                Next
            End If

            For Each name As String In names
                If Not dataTable.Columns.Contains(name) Then dataTable.Columns.Add(name, GetType(String))
            Next
            For Each fields As String() In rows
                Dim row As DataRow = dataTable.NewRow()
                For i As Integer = 0 To Math.Min(fields.Length, names.Count) - 1
                    If fields(i) <> "" Then row(names(i)) = fields(i)
                Next
                dataTable.Rows.Add(row)
            Next
            Return rows.Count
        End Function

    End Module

    Friend Class JetExcel

        Private ReadOnly FilePath As String
        Private Workbook As HSSFWorkbook

        Public Sub New(ByVal filePath As String)
            Me.FilePath = filePath
        End Sub

        ' "CREATE TABLE Sheet1 ([A] String, ...)" starts the sheet with its header row, a name bracketed or not;
        ' "INSERT INTO Sheet1 ([A], ...) VALUES ('a', ...)" adds a row, '' in a literal standing for '.
        Public Function Execute(ByVal commandText As String) As Integer
            Dim create As Match = Regex.Match(commandText, "^CREATE TABLE (\S+) \((.*)\)$")
            If create.Success Then
                Workbook = New HSSFWorkbook()
                AddRow(Workbook.CreateSheet(create.Groups(1).Value), Regex.Split(create.Groups(2).Value.Replace(" String", ""), ", ").Select(Function(name) name.Trim("["c, "]"c)).ToList())
                Return 0
            End If
            Dim insert As Match = Regex.Match(commandText, "^INSERT INTO (\S+) \(.*?\) VALUES \((.*)\)$")
            Dim values As New List(Of String)
            For Each literal As Match In Regex.Matches(insert.Groups(2).Value, "'((?:[^']|'')*)'")
                values.Add(literal.Groups(1).Value.Replace("''", "'"))
            Next
            AddRow(Workbook.GetSheet(insert.Groups(1).Value), values)
            Return 1
        End Function

        Private Sub AddRow(ByVal sheet As NPOI.SS.UserModel.ISheet, ByVal values As IList(Of String))
            Dim row = sheet.CreateRow(sheet.PhysicalNumberOfRows)
            For i As Integer = 0 To values.Count - 1
                row.CreateCell(i).SetCellValue(values(i))
            Next
        End Sub

        Public Sub Save()
            If Workbook Is Nothing Then Exit Sub
            Using fs As New FileStream(FilePath, FileMode.Create)
                Workbook.Write(fs)
            End Using
        End Sub

    End Class

End Namespace
