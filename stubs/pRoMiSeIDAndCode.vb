Namespace pRoMiSeIDAndCode
    Public Class pRoMiSeIDAndCode
        Public Class MemberCodeSetting_Data
        End Class
        Public Class MemberFrontAdd_Data
        End Class
    End Class
End Namespace
