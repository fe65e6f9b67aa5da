Namespace ExtendedDotNET.Controls.Panels
    Public Class Panel
        Inherits Global.System.Windows.Forms.Panel
    End Class
End Namespace
