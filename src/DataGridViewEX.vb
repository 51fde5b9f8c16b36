''' <summary>
''' The grid of all four forms. Mono's DataGridView raises the editing events otherwise than WinForms: a cell
''' edited by keyboard is not dirty in CellValidating, which gets the value already parsed (text that does not
''' parse never reaches it), CellParsing is never raised, CellValidated comes before the new value is committed,
''' a cell holding DBNull shows empty, and a row picked by its header does not become the current row. Where
''' the runtime is Mono, this class gives the forms what WinForms does; elsewhere it is the plain DataGridView.
''' </summary>
Public Class DataGridViewEX
    Inherits DataGridView

    Private Shared ReadOnly OnMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

    Private Const NonPublicInstance As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ' 編集開始時の編集コントロールの文字列
    Private EditStartText As String
    ' CellValidated をこのクラスが既に発生させたか
    Private ValidatedRaised As Boolean

    ''' <summary>
    ''' As in WinForms, True while the user has changed the cell being edited.
    ''' </summary>
    Public Shadows ReadOnly Property IsCurrentCellDirty() As Boolean
        Get
            If MonoEditing Then Return MyBase.IsCurrentCellDirty OrElse EditingControl.Text <> EditStartText
            Return MyBase.IsCurrentCellDirty
        End Get
    End Property

    ' Mono is editing a cell, or ending its edit (its CommitEdit)
    Private ReadOnly Property MonoEditing() As Boolean
        Get
            Return OnMono AndAlso IsCurrentCellInEditMode AndAlso EditingControl IsNot Nothing
        End Get
    End Property

    Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
        EditStartText = e.Control.Text
        MyBase.OnEditingControlShowing(e)
    End Sub

    ''' <summary>
    ''' WinForms order: CellValidating with the text as edited; CellParsing only when it was not cancelled; the
    ''' value committed; then CellValidated.
    ''' </summary>
    Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
        If Not MonoEditing Then
            MyBase.OnCellValidating(e)
            Exit Sub
        End If

        Dim parsedValue As Object = e.FormattedValue
        GetType(DataGridViewCellValidatingEventArgs).GetField("formattedValue", NonPublicInstance).SetValue(e, EditingControl.Text)
        MyBase.OnCellValidating(e)
        If e.Cancel OrElse Not IsCurrentCellDirty Then Exit Sub

        Dim cell As DataGridViewCell = Rows(e.RowIndex).Cells(e.ColumnIndex)
        Dim parsing As New DataGridViewCellParsingEventArgs(e.RowIndex, e.ColumnIndex, e.FormattedValue, cell.ValueType, cell.InheritedStyle)
        OnCellParsing(parsing)
        cell.Value = If(parsing.ParsingApplied, parsing.Value, parsedValue)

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

    ''' <summary>
    ''' Text that Mono cannot parse ends its edit with a data error before CellValidating: as in WinForms,
    ''' CellValidating sees the text first, and the data error follows only when it was not cancelled.
    ''' </summary>
    Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
        If MonoEditing AndAlso (e.Context And DataGridViewDataErrorContexts.Commit) <> 0 Then
            Dim validating As DataGridViewCellValidatingEventArgs = CType(Activator.CreateInstance(GetType(DataGridViewCellValidatingEventArgs),
                NonPublicInstance, Nothing, New Object() {e.ColumnIndex, e.RowIndex, EditingControl.Text}, Nothing), DataGridViewCellValidatingEventArgs)
            MyBase.OnCellValidating(validating)
            If validating.Cancel Then Exit Sub
        End If
        MyBase.OnDataError(displayErrorDialogIfNoHandler, e)
    End Sub

    ''' <summary>
    ''' As in WinForms, a row picked by its header becomes the current row, at the current column or else the
    ''' first visible one (Mono only selects it).
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Dim hit As HitTestInfo = HitTest(e.X, e.Y)
        If OnMono AndAlso e.Button = MouseButtons.Left AndAlso hit.Type = DataGridViewHitTestType.RowHeader Then
            Dim column As DataGridViewColumn = If(CurrentCell Is Nothing, Columns.GetFirstColumn(DataGridViewElementStates.Visible), CurrentCell.OwningColumn)
            If column IsNot Nothing Then CurrentCell = Rows(hit.RowIndex).Cells(column.Index)
            ' An edit that fails its validation keeps the current row, and its message shows once.
            If CurrentCellAddress.Y <> hit.RowIndex Then Exit Sub
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
        MyBase.OnCellFormatting(e)
        ' As in WinForms, a cell holding DBNull shows the column's NullValue (Mono's cell style lacks it).
        If OnMono AndAlso Not e.FormattingApplied AndAlso IsDBNull(e.Value) AndAlso e.ColumnIndex >= 0 Then
            e.Value = Columns(e.ColumnIndex).DefaultCellStyle.NullValue
            e.FormattingApplied = True
        End If
    End Sub

End Class
