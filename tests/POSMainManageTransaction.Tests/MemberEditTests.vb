''' <summary>Adding and editing members through the public class: new IDs, member codes, settings, activate reward points.</summary>
Public Class MemberEditTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new FrontDatabase, which Dispose releases.
    ''' </summary>
    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly manager As Global.POSMainManageTransaction.POSMainManageTransaction = db.NewManager()
    ''' <summary>
    ''' One field shared by all assertions in a test. Each call overwrites it with its own message.
    ''' </summary>
    Private resultText As String = ""

    <Fact>
    Public Sub NewMemberAndGroupID_FollowTheHighestIDs()
        ' Worked example: the highest member ID is 7, so the next is 8. The highest group ID is 3,
        ' so the next is 4.
        db.Execute("Insert Into Members (MemberID, MemberGroupID) Values (7, 1)")
        db.Execute("Insert Into MemberGroup (MemberGroupID) Values (3)")

        Assert.Equal(8, manager.AddNewOrEditMember_NewMemberID())
        Assert.Equal(4, manager.AddNewOrEditMember_NewMemberGroupID())
    End Sub

    <Fact>
    Public Sub MemberCode_IsMadeFromTheSettingAndTheStoredMaxCode()
        ' Prefix M and total length 6.
        db.Execute("Insert Into MemberCodeSetting (Prefix, CodeLength) Values ('M', 6)")
        Dim setting = manager.AddNewOrEditMember_GetMemberCodeSettingDetail()
        Assert.Equal("M", setting.Prefix)
        Assert.Equal(6, setting.CodeLength)
        ' Group 2 has no stored max code yet, so the first code is the prefix plus 1, zero-padded
        ' to six characters in total: M00001.
        Assert.Equal("M00001", manager.AddNewOrEditMember_AutoCreateMemberCode(2))

        Assert.True(manager.AddNewOrEditMember_UpdateMaxMemberCode(2, "M00041", resultText), resultText)
        ' The second update replaces the first rather than adding a row. The next code is the
        ' stored max plus one: M00042 gives M00043.
        Assert.True(manager.AddNewOrEditMember_UpdateMaxMemberCode(2, "M00042", resultText), resultText)

        Assert.Equal("M00042", db.Query("Select MaxMemberCode From MaxMemberCode Where MemberGroupID = 2").Rows(0)(0))
        Assert.Equal("M00043", manager.AddNewOrEditMember_AutoCreateMemberCode(2))
    End Sub

    <Fact>
    Public Sub FrontAddDataList_ListsTheFormFieldsInOrder()
        ' The rows are inserted out of order. The list must come back sorted by FieldOrder, with
        ' the IsRequire flag carried along.
        db.Execute("Insert Into MemberFrontAddData (FieldOrder, FieldName, IsRequire) Values (2, 'Phone', 0), (1, 'FirstName', 1)")

        Dim fields = manager.AddNewOrEditMember_GetMemberFrontAddDataList()

        Assert.Equal({"FirstName", "Phone"}, fields.Select(Function(f) f.FieldName).ToArray())
        Assert.True(fields(0).IsRequire)
    End Sub

    <Fact>
    Public Sub ConfigSettings_UseTheGroupRowElseTheDefaultRow()
        ' SettingFor 1, 2 and 3 are read by the activate, add and renew getters. MemberGroupID -99
        ' is the fallback row.
        db.Execute("Insert Into MemberActivateRenewSetting (SettingFor, MemberGroupID, MemberExpireDateType, NumberOfExpireDate) Values " &
                   "(1, 5, 1, 10), (1, -99, 2, 1), (2, -99, 3, 2), (3, 5, 1, 30)")

        Dim activate = manager.AddNewOrEditMember_GetActivateMemberConfigSetting(5)
        Assert.Equal(10, activate.NumberOfExpireDate)
        ' Group 5 has no SettingFor 2 row, so the add setting falls back to the -99 row (2).
        ' Activate (10) and renew (30) use group 5's own rows.
        Assert.Equal(2, manager.AddNewOrEditMember_GetAddNewMemberConfigSetting(5).NumberOfExpireDate)
        Assert.Equal(30, manager.AddNewOrEditMember_GetRenewNewMemberConfigSetting(5).NumberOfExpireDate)
        ' Group 6 has no rows of its own, so activate falls back to the -99 row, whose value is 1.
        Assert.Equal(1, manager.AddNewOrEditMember_GetActivateMemberConfigSetting(6).NumberOfExpireDate)
        Dim later As Date = Date.Today.AddYears(1)
        ' The activate row has MemberExpireDateType 1 and 10, and the expire date comes out as the
        ' given date plus 10 days.
        Assert.Equal(later.AddDays(10), manager.AddNewOrEditMember_GetExpireDateFromConfigSetting(activate, later))
    End Sub

    <Fact>
    Public Sub ActivateMember_AddsTheGroupsRewardPoints()
        db.Execute("Insert Into Members (MemberID, MemberGroupID) Values (9, 5)")
        ' Group 5's 100 points win over the fallback row's 20.
        db.Execute("Insert Into MemberActivateRenewSetting (SettingFor, MemberGroupID, RewardPoint) Values (1, 5, 100), (1, -99, 20)")
        Dim points As Decimal

        ' Staff 3 is recorded on the point row, and the added points come back through points.
        Assert.True(manager.CRMFeature_ActivateMember_AutoInsertRewardPoint(9, 3, points, resultText), resultText)

        Assert.Equal(100D, points)
        Dim row As DataRow = db.Query("Select RewardPoint, StaffID From MemberRewardPoint Where MemberID = 9").Rows(0)
        Assert.Equal(100D, CDec(row("RewardPoint")))
        Assert.Equal(3, CInt(row("StaffID")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.Dispose()
    End Sub
End Class
