' Stand-in for the maker's FrontCenterObjectLib library (the data objects shared by the front-end
' programs), rebuilt from its callers in src/. Only the data class src uses is here; it is real.

Namespace FrontCenterObjectLib

    ''' <summary>A product department (used for the comment departments offered for a product).</summary>
    Public Class clsProductDeptInfo
        Public iPGroupID As Integer
        Public iPDeptID As Integer
        Public szPDeptCode As String = ""
        Public szPDeptName As String = ""
    End Class

End Namespace
