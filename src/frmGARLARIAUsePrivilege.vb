' Runs a member-privilege redemption screen. The operator finds a member by code, by card swipe or
' by search, then moves privilege units one at a time from the member's available list into a use
' list, and the use is recorded as a POS transaction. Two parallel lists,
' currentMemberPrivilegeList and currentUsePrivilegeList, back the two XPTable grids row for row,
' so list index and grid row index must stay aligned whenever rows are added or removed.
' xcmdUsePrivilege_Click creates a transaction, adds one order per use row, writes use details
' inside a MySQL transaction, sends them through POSCACFeature, then pays, prints and completes,
' undoing earlier steps when a later one fails. NewUseMemberPrivilege resets all of this state; it
' runs on load, after each successful save and at the start of each member load.
Imports POSTypeClass
Imports POSPrintReceiptModule
Imports pRoMiSeUtil
Imports pRoMiSeIDAndCode
Imports POSMySQL
Imports FrontCenterObjectLib
Imports FrontUtil
Imports POSDBSQLFront
Imports POSPaymentModule
Imports POSSessionModule
Imports POSAuthorizeAndMessageModule
Imports POSCAsianFeature
Imports MySql.Data.MySqlClient
Imports clsAdjustFormAndControl
Imports POSReprintAndVoidModule

Friend Class frmGARLARIAUsePrivilege
    ''' <summary>
    ''' Member whose code is prefilled on load; zero, which is the Integer value of Nothing, skips
    ''' the prefill.
    ''' </summary>
    Private _defaultMemberID As Integer

    Dim clsVariable As ClassGlobalVariable
    Const FORM_WIDTH As Integer = 884
    Const FORM_HEIGHT As Integer = 586
    ''' <summary>
    ''' Column indexes in xptMemberPrivilege rows; column 0 is the empty leading cell that
    ''' InsertPrivilegeDetailIntoTableListview adds first.
    ''' </summary>
    Const POSITION_PRIVILEGENAME As Integer = 1
    Const POSITION_AMOUNT As Integer = 2
    Const POSITION_SELECTPRIVILEGE As Integer = 3
    ''' <summary>
    ''' Column indexes in xptUsePrivilege rows, which use the same four-cell layout as the member
    ''' grid.
    ''' </summary>
    Const POSITION_USE_PRIVILEGENAME As Integer = 1
    Const POSITION_USE_AMOUNT As Integer = 2
    Const POSITION_DELETEPRIVILEGE As Integer = 3

    Dim currentMemberInfo As GARLARIA_MemberAndPrivilegeInfo
    ''' <summary>
    ''' Use rows to be saved, one per distinct PrivilegeID, in the same order as the xptUsePrivilege
    ''' rows.
    ''' </summary>
    Dim currentUsePrivilegeList As List(Of GARLARIA_PrivilegeOrderDetail)
    ''' <summary>
    ''' The member's privileges with their remaining unit counts, in the same order as the
    ''' xptMemberPrivilege rows; the counts drop as units move to the use list.
    ''' </summary>
    Dim currentMemberPrivilegeList As List(Of GARLARIA_CurrentMemberPrivilege)

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal defaultMemberID As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        clsVariable = clsGlobalVariable
        SetTextInControl()

        Dim newSize As System.Drawing.Size
        newSize = New System.Drawing.Size(FORM_WIDTH, FORM_HEIGHT)
        ' Scales the base 884 x 586 size to the current screen resolution before the controls
        ' themselves are adjusted.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(newSize)

        AdjustForm.AdjustControlByScreenResolution(Me)
        AdjustForm.AdjustControlByScreenResolution(grbMemberDetail)
        AdjustForm.AdjustControlByScreenResolution(pnlHeader)
        _defaultMemberID = defaultMemberID
    End Sub

    Private Sub SetTextInControl()
        xcmdClose.Text = "Close"
        xcmdUsePrivilege.Text = "Use Privilege"
        lblHeader.Text = "แลก-ใช้ Privilege"
        grbMemberDetail.Text = "ระบุข้อมูลสมาชิก"
        txtColPrivilegeProduct.Text = "รายการที่แลกได้"
        txtColPrivilegeAmount.Text = "จำนวน"
        cmdColUsePrivilege.Text = ""
        txtColUsePrivilegeProduct.Text = "รายการที่ใช้"
        txtColUsePrivilegeAmount.Text = "จำนวน"
        cmdColDeletePrivilege.Text = ""
        xcmdSearchMember.Text = "ค้นหาสมาชิก"
        lblMemberExpireDate.Text = "วันหมดอายุ :"
        lblMemberTelephone.Text = "โทรศัพท์ :"
        lblMemberName.Text = "ชื่อนามสกุล :"
        lblMemberCode.Text = "รหัสสมาชิก :"
        lblFooter.Text = ""
        Me.Text = "Use Privilege"
    End Sub

    ''' <summary>
    ''' Appends a four-cell row (empty, name, formatted amount, button caption) to the member grid
    ''' when isForCurrentListview is True, and otherwise to the use grid.
    ''' </summary>
    Private Sub InsertPrivilegeDetailIntoTableListview(ByVal privilegeName As String, ByVal amount As Integer, ByVal isForCurrentListview As Boolean)
        Dim newRow As New XPTable.Models.Row
        If isForCurrentListview Then
            xptMemberPrivilege.TableModel.Rows.Add(newRow)
        Else
            xptUsePrivilege.TableModel.Rows.Add(newRow)
        End If

        newRow.Cells.Add(New XPTable.Models.Cell(""))
        newRow.Cells.Add(New XPTable.Models.Cell(privilegeName))
        newRow.Cells.Add(New XPTable.Models.Cell(Format(amount, clsUtilData.StringFormat_Amount)))
        If isForCurrentListview Then
            newRow.Cells.Add(New XPTable.Models.Cell("ใช้"))
        Else
            newRow.Cells.Add(New XPTable.Models.Cell("ลบ"))
        End If
    End Sub

    ''' <summary>
    ''' Replaces the member info and both lists with empty instances, then clears the text boxes and
    ''' both grids, so lists and grids start aligned at zero rows.
    ''' </summary>
    Private Sub NewUseMemberPrivilege()
        currentMemberInfo = New GARLARIA_MemberAndPrivilegeInfo
        currentUsePrivilegeList = New List(Of GARLARIA_PrivilegeOrderDetail)
        currentMemberPrivilegeList = New List(Of GARLARIA_CurrentMemberPrivilege)

        ClearRedeemMemberDetailControl()
        ClearAllTableListviewOrderControl()
    End Sub

    Private Sub ClearRedeemMemberDetailControl()
        'clear redeem detail
        txtMemberCode.Text = ""
        txtMemberName.Text = ""
        txtMemberTelePhone.Text = ""
        txtMemberExpireDate.Text = ""
    End Sub

    Private Sub ClearAllTableListviewOrderControl()
        xptUsePrivilege.TableModel.Rows.Clear()
        xptMemberPrivilege.TableModel.Rows.Clear()
    End Sub

    Private Function CheckValidRedeemTransaction() As Boolean
        ' Saving is refused when no unit has been moved to the use list.
        If currentUsePrivilegeList.Count = 0 Then
            POSFrontAuthorizeAndMessage.MessageDialog("คุณยังไม่ได้ใส่รายการที่ใช้ โปรแกรมไม่อนุญาตให้บันทึกข้อมูลการใช้ได้", _
                                    POSLanguageFunction.GetLanguageText(45, 23, "Invalid Data"), Windows.Forms.MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True
    End Function

    Private Sub xcmdUsePrivilege_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdUsePrivilege.Click
        If Not CheckValidRedeemTransaction() Then
            Exit Sub
        End If

        If clsUtilData.POSSaveToLogFile = True Then clsUtilData.WriteDataToLogFile("GARLARIA Use Privilege - Add New Transaction", "")

        Dim newtran As New Data_TransactionDetail
        Dim errMsg As String = ""
        ' Creates the transaction with the member's name and ID; nothing has been written yet at
        ' this point, so a failure only reports and returns.
        If Not TransactionModule.CreateNewTransactionForFastFood(clsVariable, 1, currentMemberInfo.MemberName, currentMemberInfo.MemberID, 1, newtran, errMsg) Then
            POSFrontAuthorizeAndMessage.MessageDialog(errMsg, "Invalid Data", Windows.Forms.MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Marks the transaction as additional type 2 in memory, and writes it to the database only
        ' when the order transaction table has a TransactionAdditionalType column.
        newtran.TransactionAddtionalType = 2
        If HasFieldInDataTable(clsUtilData.dtOrderTransactionField, "TransactionAdditionalType") Then
            POSTransactionSQL.UpdateTransactionAdditionalType(clsVariable.POSDBUtil, clsVariable.POSConn, newtran.TransactionID, newtran.ComputerID, 2)
        End If

        If clsUtilData.POSSaveToLogFile = True Then clsUtilData.WriteDataToLogFile("GARLARIA Use Privilege - Add Order Into Transaction", "")

        'add order into order temp
        For Each tranOrder As GARLARIA_PrivilegeOrderDetail In currentUsePrivilegeList
            Dim option1 As ProductEnableExpireForAdd_Data
            option1 = ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(Nothing, Nothing, "")
            ' Each use row becomes one order, with its PrivilegeID as the product and its
            ' UseAmount as the quantity; if any add fails, every order already added to newtran is
            ' deleted before returning.
            If Not clsVariable.clsManageOrder.GARLARIA_AddInvoiceOrder(ProductType.NormalProduct, tranOrder.PrivilegeID, _
                                                                  tranOrder.PrivilegeName, tranOrder.PrivilegeName, 1, _
                                                                  tranOrder.UseAmount, 0, newtran, errMsg) Then

                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, "Invalid Data", Windows.Forms.MessageBoxIcon.Exclamation)
                clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, True, clsUtilData.POSStaffData.iStaffID, newtran, errMsg)
                Exit Sub
            End If

            tranOrder.TransactionID = newtran.TransactionID
            tranOrder.ComputerID = newtran.ComputerID
            ' Each use row is tied to the order added for it, at the same index in the order list.
            tranOrder.OrderID = newtran.OrderList(currentUsePrivilegeList.IndexOf(tranOrder)).iOrderID
            ' Each use row gets a fresh GUID reference plus the current session and computer,
            ' stored on the row so the database insert and the later send carry the same values.
            tranOrder.ReferenceNo = POSDBSQLFront.POSUtilSQL.CreateNewGUID()
            tranOrder.SessionID = clsUtilData.POSCurrentSessionID
            tranOrder.SessionComputerID = clsUtilData.POSComputerID
        Next

        Dim payresult As New Data_PaymentResult
        ' The server time is read once and reused for every use-detail row and for
        ' CompleteTransaction, so all of these records share one timestamp.
        Dim currentDatetimeForMySQL As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        ' All use-detail inserts run in one serializable transaction. Either every row is written,
        ' or on any exception none is and the orders are deleted.
        Dim mysqlTran As MySqlTransaction = clsVariable.POSConn.BeginTransaction(System.Data.IsolationLevel.Serializable)

        Try
            For Each tranOrder As GARLARIA_PrivilegeOrderDetail In currentUsePrivilegeList

                CACSQL.AddMemberPrivilegeUseDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mysqlTran, _
                                                                     tranOrder.TransactionID, tranOrder.ComputerID, tranOrder.OrderID, _
                                                                     tranOrder.SessionID, tranOrder.SessionComputerID, tranOrder.MemberID, _
                                                                     tranOrder.MemberCode, tranOrder.PrivilegeRequestID, tranOrder.PrivilegeID, _
                                                                     tranOrder.PrivilegeName, FormatDateForMySQL(clsUtilData.POSCurrentDate), _
                                                                     clsUtilData.POSShopID, tranOrder.ReferenceNo, tranOrder.UseAmount, _
                                                                     tranOrder.RemainAmount, FormatDateForMySQL(tranOrder.ExpireDate), _
                                                                     clsUtilData.POSStaffData.iStaffID, currentDatetimeForMySQL)

            Next

            mysqlTran.Commit()
        Catch ex As Exception
            mysqlTran.Rollback()
            POSFrontAuthorizeAndMessage.MessageDialog(ex.ToString, "Invalid Data", Windows.Forms.MessageBoxIcon.Exclamation)

            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error When Add GARLARIA Use Privilege : " & ex.ToString)

            clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, True, clsUtilData.POSStaffData.iStaffID, newtran, errMsg)

            Exit Sub
        End Try

        ' Sends the use list after the local commit. If the send fails, the orders and the
        ' committed use details for this transaction are deleted, and the error is shown and
        ' logged only when errMsg is not empty.
        If Not POSCACFeature.SendUseMemberPrivilege(clsVariable.POSDBUtil, clsVariable.POSConn, currentUsePrivilegeList, errMsg) Then
            If errMsg <> "" Then
                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, "Invalid Data", Windows.Forms.MessageBoxIcon.Exclamation)
            End If

            clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, True, clsUtilData.POSStaffData.iStaffID, newtran, errMsg)

            'delete privilege order
            CACSQL.DeleteMemberPrivilegeUseDetail(clsVariable.POSDBUtil, clsVariable.POSConn, newtran.TransactionID, newtran.ComputerID, 0)

            If errMsg <> "" Then
                errMsg = "Error When Send GARLARIA Use Privilege To WebService : " & errMsg
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errMsg)
            End If
            Exit Sub
        End If

        Dim ismanualopencashdrawer As Boolean
        ' Pays the transaction; on failure the same cleanup as a failed send runs, deleting the
        ' orders and the use details.
        If Not FastPayTransactionProcess(clsVariable, newtran, -1, payresult, ismanualopencashdrawer, errMsg) Then
            POSFrontAuthorizeAndMessage.MessageDialog(errMsg, "Invalid Data", Windows.Forms.MessageBoxIcon.Exclamation)
            clsVariable.clsManageOrder.DeleteAllFastFoodAndRetailOrder(True, True, clsUtilData.POSStaffData.iStaffID, newtran, errMsg)

            'delete privilege order
            CACSQL.DeleteMemberPrivilegeUseDetail(clsVariable.POSDBUtil, clsVariable.POSConn, newtran.TransactionID, newtran.ComputerID, 0)

            Exit Sub
        End If

        ' A print failure is only reported; the transaction is still completed after it.
        If Not PrintReceiptAfterFinalizeTransaction(clsVariable, newtran, payresult, True, errMsg) Then
            POSFrontAuthorizeAndMessage.MessageDialog(errMsg, "Invalid Data", Windows.Forms.MessageBoxIcon.Exclamation)
        End If
        CompleteTransaction(clsVariable, newtran, currentDatetimeForMySQL)

        POSFrontAuthorizeAndMessage.MessageDialog("ทำรายการเรียกใช้ privilege เรียบร้อยแล้ว", "Use Privilege Success.", Windows.Forms.MessageBoxIcon.Information)

        ' Clears the member and both lists so the next redemption starts from an empty screen.
        NewUseMemberPrivilege()

    End Sub

    Private Sub xcmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmGARLARIAUsePrivilege_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NewUseMemberPrivilege()

        ' Comparing an Integer with Nothing compares it with zero, so only a nonzero default
        ' member ID triggers the lookup. Only the code box is filled; no member is loaded until
        ' the operator presses Enter or searches.
        If _defaultMemberID <> Nothing Then
            Dim dt As DataTable = POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _defaultMemberID)
            If dt.Rows.Count <> 0 Then
                txtMemberCode.Text = CStr(dt.Rows(0).Item("MemberCode"))
            End If
        End If

        txtMemberCode.Select()
    End Sub

    Private Sub xptUsePrivilege_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptUsePrivilege.CellButtonClicked
        ' Only clicks in the delete column act; clicks in other columns are ignored.
        Select Case e.Column
            Case POSITION_DELETEPRIVILEGE
                DeleteUsePrivilege(e.Cell.Row.Index)
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Gives the removed row's UseAmount back to the member privilege with the same PrivilegeID and
    ''' updates that grid row at the same index. It then removes the use row from list and grid at
    ''' selIndex so both stay aligned. Example: a use row of 3 for a privilege with 2 left brings
    ''' that privilege back to 5.
    ''' </summary>
    Private Sub DeleteUsePrivilege(ByVal selIndex As Integer)
        Dim selPrivilege As GARLARIA_PrivilegeOrderDetail = currentUsePrivilegeList(selIndex)
        For i As Integer = 0 To currentMemberPrivilegeList.Count - 1
            Dim onePrivilege As GARLARIA_CurrentMemberPrivilege = currentMemberPrivilegeList(i)
            If onePrivilege.PrivilegeID = selPrivilege.PrivilegeID Then
                onePrivilege.CurrentAmount += selPrivilege.UseAmount
                ' POSITION_USE_AMOUNT has the same value as POSITION_AMOUNT, 2, so this writes the
                ' member grid's amount column.
                xptMemberPrivilege.TableModel.Rows(i).Cells(POSITION_USE_AMOUNT).Text = Format(onePrivilege.CurrentAmount, clsUtilData.StringFormat_Amount)
                Exit For
            End If
        Next
        currentUsePrivilegeList.RemoveAt(selIndex)

        xptUsePrivilege.TableModel.Rows.RemoveAt(selIndex)
    End Sub

    Private Sub xptMemberPrivilege_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptMemberPrivilege.CellButtonClicked
        Select Case e.Column
            Case POSITION_SELECTPRIVILEGE
                SelectMemberPrivilegeToList(e.Cell.Row.Index)
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Moves exactly one unit from the member privilege at selIndex to the use list, and a
    ''' privilege at zero is ignored. Example: with 4 left and no use row, a new use row gets
    ''' UseAmount 1 and RemainAmount 3, and the member row shows 3. A second click raises the use
    ''' row to 2, lowers its RemainAmount to 2 and shows 2 on the member row.
    ''' </summary>
    Private Sub SelectMemberPrivilegeToList(ByVal selIndex As Integer)
        Dim selectedAmount As Integer = 1
        Dim selPrivilege As GARLARIA_CurrentMemberPrivilege = currentMemberPrivilegeList(selIndex)
        If selPrivilege.CurrentAmount = 0 Then
            Exit Sub
        End If

        ' Set to True when a use row with the same PrivilegeID is found and increased, so no
        ' second row is added for that privilege.
        Dim insertNewPrivilegeOrder As Boolean = False
        For i As Integer = 0 To currentUsePrivilegeList.Count - 1
            Dim onePrivilegeOrder As GARLARIA_PrivilegeOrderDetail = currentUsePrivilegeList(i)
            If selPrivilege.PrivilegeID = onePrivilegeOrder.PrivilegeID Then
                onePrivilegeOrder.UseAmount += selectedAmount
                onePrivilegeOrder.RemainAmount -= selectedAmount
                xptUsePrivilege.TableModel.Rows(i).Cells(POSITION_USE_AMOUNT).Text = Format(onePrivilegeOrder.UseAmount, clsUtilData.StringFormat_Amount)
                insertNewPrivilegeOrder = True
                Exit For
            End If
        Next

        If insertNewPrivilegeOrder = False Then
            currentUsePrivilegeList.Add(GARLARIA_PrivilegeOrderDetail.NewGARLARIAPrivilegeOrder(currentMemberInfo.MemberID, currentMemberInfo.MemberCode, selPrivilege.PrivilegeRequestID, _
                                                                                      selPrivilege.PrivilegeID, selPrivilege.PrivilegeName, selectedAmount, _
                                                                                      selPrivilege.CurrentAmount - selectedAmount, selPrivilege.ExpireDate))
            ' A newly added use grid row always shows the single unit just moved.
            InsertPrivilegeDetailIntoTableListview(selPrivilege.PrivilegeName, CInt(Format(selectedAmount, clsUtilData.StringFormat_Amount)), False)
        End If

        selPrivilege.CurrentAmount -= selectedAmount
        xptMemberPrivilege.TableModel.Rows(selIndex).Cells(POSITION_AMOUNT).Text = Format(selPrivilege.CurrentAmount, clsUtilData.StringFormat_Amount)
    End Sub

    ''' <summary>
    ''' Holds one member privilege with a mutable CurrentAmount, which the form lowers and raises as
    ''' units move between the grids.
    ''' </summary>
    Private Class GARLARIA_CurrentMemberPrivilege
        Public PrivilegeRequestID As String
        Public PrivilegeID As String
        Public PrivilegeName As String
        Public ExpireDate As Date
        Public CurrentAmount As Integer

        Public Shared Function NewCurrentPrivilege(ByVal requestID As String, ByVal privilegeID As String, ByVal privilegeName As String, _
                                                    ByVal expireDate As Date, ByVal currentAmount As Integer) As GARLARIA_CurrentMemberPrivilege

            Dim newPrivilege As New GARLARIA_CurrentMemberPrivilege
            newPrivilege.PrivilegeRequestID = requestID
            newPrivilege.PrivilegeID = privilegeID
            newPrivilege.PrivilegeName = privilegeName
            newPrivilege.ExpireDate = expireDate
            newPrivilege.CurrentAmount = currentAmount

            Return newPrivilege
        End Function
    End Class

    Private Sub xcmdSearchMember_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdSearchMember.Click
        Dim garlariaMemberInfo As New GARLARIA_MemberAndPrivilegeInfo
        Dim errMsg As String = ""
        ' Both lookup paths end in InsertMemberAndPrivilegeDetail on success. On failure a message
        ' appears only when errMsg is not empty, focus returns to the code box, and the current
        ' member is left unchanged.
        If Not POSCACFeature.SearchGARLARIAMemberInfo(clsVariable.POSDBUtil, clsVariable.POSConn, garlariaMemberInfo, errMsg) Then
            If errMsg <> "" Then
                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(45, 23, "Invalid Data"), Windows.Forms.MessageBoxIcon.Exclamation)
            End If
            txtMemberCode.Select()
            Exit Sub
        End If

        InsertMemberAndPrivilegeDetail(garlariaMemberInfo)
    End Sub

    Private Sub SearchMemberFromCode()
        Dim garlariaMemberInfo As New GARLARIA_MemberAndPrivilegeInfo
        Dim errMsg As String = ""
        ' Looks the member up by the trimmed text of the code box.
        If Not POSCACFeature.GetGARLARIAMemberInfo(clsVariable.POSDBUtil, clsVariable.POSConn, Trim(txtMemberCode.Text), garlariaMemberInfo, errMsg) Then
            If errMsg <> "" Then
                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(45, 23, "Invalid Data"), Windows.Forms.MessageBoxIcon.Exclamation)
            End If
            txtMemberCode.Select()
            Exit Sub
        End If

        InsertMemberAndPrivilegeDetail(garlariaMemberInfo)
    End Sub

    ''' <summary>
    ''' Resets everything first, so loading a member discards any unsaved use rows of the previous
    ''' one. It then fills the text boxes and builds the member list and grid together, in the same
    ''' order.
    ''' </summary>
    Private Sub InsertMemberAndPrivilegeDetail(ByVal garlariaMemberInfo As GARLARIA_MemberAndPrivilegeInfo)
        NewUseMemberPrivilege()

        currentMemberInfo = garlariaMemberInfo

        'set member info to control
        txtMemberCode.Text = garlariaMemberInfo.MemberCode
        txtMemberName.Text = garlariaMemberInfo.MemberName
        txtMemberTelePhone.Text = garlariaMemberInfo.Telephone
        ' Comparing a Date with Nothing tests for its default value, so an unset expiry shows as
        ' empty.
        If garlariaMemberInfo.ExpireDate <> Nothing Then
            txtMemberExpireDate.Text = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(garlariaMemberInfo.ExpireDate, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString)
        Else
            txtMemberExpireDate.Text = ""
        End If

        currentMemberPrivilegeList = New List(Of GARLARIA_CurrentMemberPrivilege)
        For Each privi As GARLARIA_MemberPrivilegeData In garlariaMemberInfo.PrivilegeList
            currentMemberPrivilegeList.Add(GARLARIA_CurrentMemberPrivilege.NewCurrentPrivilege(privi.PrivilegeRequestID, privi.PrivilegeID, privi.PrivilegeName, privi.ExpireDate, privi.PrivilegeCurrentAmount))
            InsertPrivilegeDetailIntoTableListview(privi.PrivilegeName, privi.PrivilegeCurrentAmount, True)
        Next

        ' The save button is disabled when the member has no privileges.
        If currentMemberPrivilegeList.Count = 0 Then
            xcmdUsePrivilege.Enabled = False
        Else
            xcmdUsePrivilege.Enabled = True
        End If
    End Sub

    Private Sub txtMemberCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMemberCode.KeyPress
        ' An empty box ignores every key, including Enter.
        If txtMemberCode.Text = "" Then Exit Sub
        If e.KeyChar = Chr(13) Then
            Dim track2 As String = ""
            ' On Enter the box text passes through the magnetic-format extractor, so a swiped card
            ' and a typed code both end up as a plain code before the lookup.
            txtMemberCode.Text = ExtractTextFromMagneticFormat(txtMemberCode.Text, clsUtilData.POSMagneticReaderProperty, track2)
            SearchMemberFromCode()
        End If
    End Sub
End Class
