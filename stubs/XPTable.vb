Namespace XPTable.Models
    Public Class ButtonColumn
    End Class
    Public Class ColumnModel
    End Class
    Public Class Table
        Inherits Global.System.Windows.Forms.Control
        Public Event CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs)
    End Class
    Public Class TableModel
    End Class
    Public Class TextColumn
    End Class
End Namespace
Namespace XPTable.Events
    Public Class CellButtonEventArgs
        Inherits Global.System.EventArgs
    End Class
End Namespace
