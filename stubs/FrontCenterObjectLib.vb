Namespace FrontCenterObjectLib
    Public Class clsProductDeptInfo
    End Class
End Namespace
