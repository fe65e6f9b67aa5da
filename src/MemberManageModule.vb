' Works out a member's new expiry date from an activate/renew setting, and loads that setting for
' a member group, falling back to a shared row when the group has none.
Imports FrontUtil.clsUtilData
Imports FrontUtil.clsUtilPrint
Imports pRoMiSeProgramProperty

Module MemberManageModule

    Friend Function ReturnMemberExpireDateFromConfigSetting(ByVal clsVariable As ClassGlobalVariable, ByVal memberConfig As POSTypeClass.Data_MemberActivateRenewSetting, ByVal currentExpireDate As Date) As Date
        ReturnMemberExpireDateFromConfigSetting = Nothing
        ' A missing date, or one on or before today, restarts the term from POSCurrentDate, while
        ' a future expiry date is extended from that date.
        If currentExpireDate = Nothing Then
            currentExpireDate = POSCurrentDate
        Else
            If currentExpireDate <= POSCurrentDate Then
                currentExpireDate = POSCurrentDate
            End If
        End If
        With memberConfig
            ' Any type outside 1 to 6 returns the default Date.
            Select Case .MemberExpireDateType
                Case 1, 4
                    ReturnMemberExpireDateFromConfigSetting = currentExpireDate.AddDays(.NumberOfExpireDate)
                Case 2, 5
                    ReturnMemberExpireDateFromConfigSetting = currentExpireDate.AddMonths(.NumberOfExpireDate)
                    ' This moves to the month's last day, e.g. 15 Jan plus 2 months gives 15 Mar,
                    ' then 15 Apr, minus 15 days gives 31 Mar.
                    If .IsAtEndOfMonthYear = 1 Then
                        ReturnMemberExpireDateFromConfigSetting = ReturnMemberExpireDateFromConfigSetting.AddMonths(1)
                        ReturnMemberExpireDateFromConfigSetting = ReturnMemberExpireDateFromConfigSetting.AddDays(-ReturnMemberExpireDateFromConfigSetting.Day)
                    End If
                Case 3, 6
                    ReturnMemberExpireDateFromConfigSetting = currentExpireDate.AddYears(.NumberOfExpireDate)
                    If .IsAtEndOfMonthYear = 1 Then
                        ' This uses 31 December of the year the term ends in.
                        ReturnMemberExpireDateFromConfigSetting = New Date(ReturnMemberExpireDateFromConfigSetting.Year, 12, 31)
                    End If
            End Select
        End With
    End Function

    Friend Function GetActivateRenewMemberConfigSetting(ByVal clsVariable As ClassGlobalVariable, ByVal settingFor As Integer, ByVal memberGroupID As Integer) As POSTypeClass.Data_MemberActivateRenewSetting
        Dim configData As DataTable = POSDBSQLFront.POSMemberStaff.GetMemberActivateReNewSetting(clsVariable.POSDBUtil, clsVariable.POSConn, settingFor, memberGroupID)
        ' If the group has no row, the lookup repeats with group -99.
        If configData.Rows.Count = 0 Then
            configData = POSDBSQLFront.POSMemberStaff.GetMemberActivateReNewSetting(clsVariable.POSDBUtil, clsVariable.POSConn, settingFor, -99)
        End If
        ' Only the first row of the result is used.
        Return POSTypeClass.Data_MemberActivateRenewSetting.NewMemberActivateRenewSetting(configData, 0)
    End Function

End Module
