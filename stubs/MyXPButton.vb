Namespace MyXPButton
    Public Class MyXPButton
        Inherits Global.System.Windows.Forms.Button
    End Class
End Namespace
