''' <summary>
''' The grid of the record manager, the security log and the recorder list. It is a DataGridView
''' of its own type so that the column helpers (PublicModule AddTextBoxColumn, AddButtonColumn
''' and their Dlg variants) take only these grids; the dialogs set everything else up.
''' </summary>
Public Class ClsDgvEx
    Inherits DataGridView
End Class
