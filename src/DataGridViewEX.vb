Public Class DataGridViewEX
    Inherits DataGridView
End Class
