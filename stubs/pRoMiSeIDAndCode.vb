' Stand-in for the maker's pRoMiSeIDAndCode library: new record IDs from the shop's ID ranges and
' member codes, rebuilt from its callers in src/.
Namespace pRoMiSeIDAndCode

    Public Class pRoMiSeIDAndCode

        ''' <summary>The ID ranges a new ID is drawn from.</summary>
        Public Enum IDRangeType
            Member
            MemberGroup
        End Enum

        ''' <summary>How member codes are made (returned by GetMemberCodeSettingDetail).</summary>
        Public Class MemberCodeSetting_Data
        End Class

        ''' <summary>One field of the front-end's add-member form (GetMemberFrontAddDataList).</summary>
        Public Class MemberFrontAdd_Data
        End Class

        Public Shared Function GetNewID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                        ByVal shopID As Integer, ByVal rangeType As IDRangeType) As Integer
            Throw New NotImplementedException()
        End Function

        Public Shared Function GetMemberFrontAddDataList(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As List(Of MemberFrontAdd_Data)
            Throw New NotImplementedException()
        End Function

        Public Shared Function GetMemberCodeSettingDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As MemberCodeSetting_Data
            Throw New NotImplementedException()
        End Function

        Public Shared Function AutoCreateNewMemberCode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                       ByVal memberGroupID As Integer, ByVal shopID As Integer, ByVal saleDate As Date) As String
            Throw New NotImplementedException()
        End Function

        Public Shared Sub InsertUpdateMaxMemberCode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                    ByVal memberGroupID As Integer, ByVal shopID As Integer,
                                                    ByVal memberCode As String, ByVal saleDate As Date)
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
