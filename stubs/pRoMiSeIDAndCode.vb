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
            Public Prefix As String = ""
            Public CodeLength As Integer
        End Class

        ''' <summary>One field of the front-end's add-member form (GetMemberFrontAddDataList).</summary>
        Public Class MemberFrontAdd_Data
            Public FieldName As String = ""
            Public IsRequire As Boolean
        End Class

        Public Shared Function GetNewID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                        ByVal shopID As Integer, ByVal rangeType As IDRangeType) As Integer
            If rangeType = IDRangeType.Member Then Return CInt(StubSql.Query(objCnn, "Select COALESCE(MAX(MemberID), 0) + 1 From Members").Rows(0)(0))
            Return CInt(StubSql.Query(objCnn, "Select COALESCE(MAX(MemberGroupID), 0) + 1 From MemberGroup").Rows(0)(0))
        End Function

        Public Shared Function GetMemberFrontAddDataList(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As List(Of MemberFrontAdd_Data)
            Dim list As New List(Of MemberFrontAdd_Data)
            For Each r As DataRow In StubSql.Query(objCnn, "Select FieldName, IsRequire From MemberFrontAddData Order By FieldOrder").Rows
                list.Add(New MemberFrontAdd_Data With {.FieldName = r("FieldName").ToString, .IsRequire = CInt(r("IsRequire")) <> 0})
            Next
            Return list
        End Function

        Public Shared Function GetMemberCodeSettingDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As MemberCodeSetting_Data
            Dim d As New MemberCodeSetting_Data
            Dim t As DataTable = StubSql.Query(objCnn, "Select Prefix, CodeLength From MemberCodeSetting")
            If t.Rows.Count > 0 Then d.Prefix = t.Rows(0)("Prefix").ToString : d.CodeLength = CInt(t.Rows(0)("CodeLength"))
            Return d
        End Function

        Public Shared Function AutoCreateNewMemberCode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                       ByVal memberGroupID As Integer, ByVal shopID As Integer, ByVal saleDate As Date) As String
            Dim setting As MemberCodeSetting_Data = GetMemberCodeSettingDetail(dbUtil, objCnn)
            Dim t As DataTable = StubSql.Query(objCnn, "Select MaxMemberCode From MaxMemberCode Where MemberGroupID = @p0 And ShopID = @p1", memberGroupID, shopID)
            Dim running As Integer = 0
            If t.Rows.Count > 0 Then Integer.TryParse(t.Rows(0)(0).ToString.Substring(setting.Prefix.Length), running)
            Return setting.Prefix & (running + 1).ToString.PadLeft(setting.CodeLength - setting.Prefix.Length, "0"c)
        End Function

        Public Shared Sub InsertUpdateMaxMemberCode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                    ByVal memberGroupID As Integer, ByVal shopID As Integer,
                                                    ByVal memberCode As String, ByVal saleDate As Date)
            StubSql.Execute(objCnn, "Insert Into MaxMemberCode (MemberGroupID, ShopID, MaxMemberCode, SaleDate) Values (@p0, @p1, @p2, @p3) " &
                            "On Duplicate Key Update MaxMemberCode = @p2, SaleDate = @p3", memberGroupID, shopID, memberCode, saleDate.Date)
        End Sub

    End Class

End Namespace
