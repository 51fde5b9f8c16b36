' The customer lists of frmMain and dlgSetup. When the selection of a list bound to a table is cleared
' (SelectedValue or SelectedIndex set to a value no item has), WinForms leaves it cleared; Mono moves the table's
' position back to the first row, which selects that row again. These classes keep it cleared.

Public Class ListBoxEX
    Inherits ListBox

    Private Clearing As Boolean

    Public Overrides Property SelectedIndex() As Integer
        Get
            Return MyBase.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            If Clearing Then Exit Property
            Clearing = value = -1 AndAlso DataSource IsNot Nothing
            Try
                MyBase.SelectedIndex = value
            Finally
                Clearing = False
            End Try
        End Set
    End Property
End Class

Public Class ComboBoxEX
    Inherits ComboBox

    Private Clearing As Boolean

    Public Overrides Property SelectedIndex() As Integer
        Get
            Return MyBase.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            If Clearing Then Exit Property
            Clearing = value = -1 AndAlso DataSource IsNot Nothing
            Try
                MyBase.SelectedIndex = value
            Finally
                Clearing = False
            End Try
        End Set
    End Property
End Class
