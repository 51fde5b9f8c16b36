''' <summary>
''' The grid of all four forms. Mono's DataGridView raises the editing events otherwise than WinForms: a cell
''' edited by keyboard is not dirty in CellValidating, CellParsing is never raised, CellValidated comes before
''' the new value is committed, and a cell holding DBNull shows empty. Where the runtime is Mono, this class
''' gives the forms what WinForms does; elsewhere it is the plain DataGridView.
''' </summary>
Public Class DataGridViewEX
    Inherits DataGridView

    Private Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

    ' 編集開始時の編集コントロールの文字列
    Private EditStartText As String
    ' CellValidated をこのクラスが既に発生させたか
    Private ValidatedRaised As Boolean

    ''' <summary>
    ''' As in WinForms, True while the user has changed the cell being edited.
    ''' </summary>
    Public Shadows ReadOnly Property IsCurrentCellDirty() As Boolean
        Get
            If OnMono AndAlso IsCurrentCellInEditMode AndAlso EditingControl IsNot Nothing Then
                Return MyBase.IsCurrentCellDirty OrElse EditingControl.Text <> EditStartText
            End If
            Return MyBase.IsCurrentCellDirty
        End Get
    End Property

    Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
        EditStartText = e.Control.Text
        MyBase.OnEditingControlShowing(e)
    End Sub

    ''' <summary>
    ''' WinForms order: CellValidating; CellParsing only when it was not cancelled; the value committed; then
    ''' CellValidated.
    ''' </summary>
    Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
        MyBase.OnCellValidating(e)
        If Not OnMono OrElse e.Cancel OrElse Not IsCurrentCellDirty Then Exit Sub

        Dim cell As DataGridViewCell = Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim parsing As New DataGridViewCellParsingEventArgs(e.RowIndex, e.ColumnIndex, e.FormattedValue, cell.ValueType, cell.InheritedStyle)
        OnCellParsing(parsing)
        If parsing.ParsingApplied Then
            cell.Value = parsing.Value
        Else
            cell.Value = cell.ParseFormattedValue(e.FormattedValue, cell.InheritedStyle, Nothing, Nothing)
        End If

        MyBase.OnCellValidated(New DataGridViewCellEventArgs(e.ColumnIndex, e.RowIndex))
        ValidatedRaised = True
    End Sub

    Protected Overrides Sub OnCellValidated(ByVal e As DataGridViewCellEventArgs)
        ' Mono's own CellValidated, before its commit, is dropped when it was raised above.
        If ValidatedRaised Then
            ValidatedRaised = False
            Exit Sub
        End If
        MyBase.OnCellValidated(e)
    End Sub

    Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
        MyBase.OnCellFormatting(e)
        ' As in WinForms, a cell holding DBNull shows the column's NullValue.
        If OnMono AndAlso Not e.FormattingApplied AndAlso IsDBNull(e.Value) Then
            e.Value = e.CellStyle.NullValue
            e.FormattingApplied = True
        End If
    End Sub

End Class
