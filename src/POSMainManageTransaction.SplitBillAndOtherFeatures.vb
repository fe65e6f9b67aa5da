' Front-end entry points that mostly forward to shared modules, passing along the database handles
' in clsVariable (POSDBUtil and POSConn) and the settings held in clsUtilData. Only the split-bill
' path has logic of its own. After a split transaction is paid, it closes that order and completes
' it. It then checks the original transaction's remaining splits and orders to decide whether the
' original may be moved and its table closed. The other members wrap magnetic-card and
' staff-barcode parsing, staff login/logout records, member sync logs, feature dialogs, export and
' AOT calls, and minimum-stock checks, several of them gated by a feature flag in clsUtilData.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Windows.Forms
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports FrontCenterObjectLib

Imports POSMySQL
Imports pRoMiSeUtil
Imports FrontUtil

Imports POSTypeClass
Imports POSDBSQLFront

Imports POSManageOrderModule

Imports POSPrintReceiptModule
Imports POSInventoryStockCardModule
Imports POSAuthorizeAndMessageModule
Imports POSCAsianFeature
Imports POSCashInOutModule
Imports pRoMiSeProgramProperty.pRoMiSeFunctionString
Imports POSExportDataToOtherSystem
Imports POSLinkToComanche
Imports POSEVoucherModule
Imports POSOrderProcessSQL
Imports POSReprintAndVoidModule
Imports POSFrontReport
Imports POSInventoryAtFront
Imports POSOtherUtility
Imports POSManagePTTFeature.PTTPriceCalcClass

Imports POSBitSlot

Partial Public Class POSMainManageTransaction

#Region "Split Bill Feature"
    ''' <summary>
    ''' Returns True and sets isMoveOriginalTransaction to tell the caller whether the original
    ''' transaction can now be moved. Returns False only when closing the table fails or an
    ''' exception is thrown, with resultText holding the reason. isMoveOriginalTransaction becomes
    ''' True only when the split is paid, every split of the original has status 2, no orders remain
    ''' on the original, and the table closes.
    ''' </summary>
    Public Function Split_MoveCompleteTransactionAfterPayment(ByRef splitTransDetail As Data_TransactionDetail, ByRef isMoveOriginalTransaction As Boolean, ByRef resultText As String) As Boolean
        resultText = ""
        Try
            'check payment complete
            Dim orderStatus As Short
            Dim strCurrentDateTime As String
            ' The order status depends on the receipt type: 11 when IsOtherReceipt is set,
            ' otherwise 2. One server timestamp string is reused for the close and for
            ' CompleteTransaction.
            If (splitTransDetail.IsPaymentComplete = True) Then
                If (splitTransDetail.IsOtherReceipt) Then
                    orderStatus = 11
                Else
                    orderStatus = 2
                End If
                strCurrentDateTime = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
                ' The split's table ID is stored on the order before the order is closed with the
                ' chosen status.
                POSTransactionSQL.UpdateTableIDInOrderTransactionFront(clsVariable.POSDBUtil, clsVariable.POSConn, splitTransDetail.TransactionID, splitTransDetail.ComputerID, splitTransDetail.TableID)
                POSTransactionSQL.CloseTransactionOrder(clsVariable.POSDBUtil, clsVariable.POSConn, splitTransDetail.TransactionID, splitTransDetail.ComputerID, orderStatus, strCurrentDateTime)

                'insert Transaction
                TransactionModule.CompleteTransaction(clsVariable, splitTransDetail, strCurrentDateTime)
            Else
                '---------------------------------------------------------------
                '       If Transaction isn't paid yet, NO need to move it. 
                '---------------------------------------------------------------
                isMoveOriginalTransaction = False
                ' An unpaid split is not an error: the method returns True and leaves the original
                ' transaction in place.
                Return True
            End If

            'check original has all split transaction is complete ??
            Dim dtSplitTransaction As DataTable
            ' Reads the split transactions linked to the original, passing 0 as the last argument.
            ' Example: splits with statuses 2, 2 and 1 stop the loop at the third row, so the
            ' original stays put.
            dtSplitTransaction = SplitTransactionSQL.GetSplitTransactionFromOriginalTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                         splitTransDetail.SplitFromTransactionID, splitTransDetail.SplitFromComputerID, 0)

            ' No rows means the original has no split records left, so its split flag is reset to
            ' 0 and nothing is moved.
            If (dtSplitTransaction.Rows.Count > 0) Then
                Dim isHasNotCompleteOrder As Boolean = False
                Dim i As Integer
                For i = 0 To dtSplitTransaction.Rows.Count - 1 Step 1
                    ' One row whose SplitTransactionStatusID is not 2 is enough to end the scan.
                    If (dtSplitTransaction.Rows(i)("SplitTransactionStatusID") <> 2) Then
                        isHasNotCompleteOrder = True
                        Exit For
                    End If
                Next
                If (isHasNotCompleteOrder = True) Then
                    isMoveOriginalTransaction = False
                    Return True
                End If
            Else
                'remove split transaction in Original Transaction
                SplitTransactionSQL.UpdateIsSplitTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, splitTransDetail.SplitFromTransactionID, splitTransDetail.SplitFromComputerID, 0)

                'No need to move Original transaction
                isMoveOriginalTransaction = False        'Update 2008-11-20
                Return True
            End If

            'check original transaction still has the not complete standard order
            If (POSTransactionSQL.CheckAndSetHasOrdersTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, splitTransDetail.SplitFromTransactionID, _
                splitTransDetail.SplitFromComputerID) = True) Then
                ' A True result keeps the original open even when every split is finished.
                isMoveOriginalTransaction = False
                Return True
            End If

            '----------------------------------------------------------
            ' --Close Table of Original Transaction
            '----------------------------------------------------------
            If (ManageTableModule.CloseTable(clsVariable, splitTransDetail.TableID, resultText) = False) Then
                ' Besides an exception, this is the only path that returns False; resultText is
                ' filled by CloseTable.
                Return False
            End If

            ' Reached only after every check above has passed.
            isMoveOriginalTransaction = True

        Catch ex As Exception
            ' An exception leaves isMoveOriginalTransaction as the caller passed it and returns
            ' the full exception text.
            resultText = ex.ToString
            Return False
        End Try

        'complete
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Forwards the original transaction key and the clearing staff ID; all clearing work happens
    ''' in SplitTransactionModule.
    ''' </summary>
    Public Function Split_ClearAllSpliTransaction(ByVal originalTransactionID As Integer, ByVal originalComputerID As Integer, ByVal clearStaffID As Integer, _
                                                 ByRef resultText As String) As Boolean
        Return SplitTransactionModule.ClearAllSplitTransactionProcess(clsVariable, originalTransactionID, originalComputerID, clearStaffID, resultText)
    End Function

#End Region


#Region "BarCodeReader and MagneticCard By Customer"

    ''' <summary>
    ''' Extracts the card code using the shop's configured magnetic reader format; extraction errors
    ''' come back through errorText.
    ''' </summary>
    Public Shared Function ReadTextFromMagneticCardReader(inputText As String, ByRef errorText As String) As String
        Dim magneticCardCode As String
        magneticCardCode = pRoMiSeUtil.pRoMiSeUtil.ExtractTextFromMagneticFormat(inputText, clsUtilData.POSMagneticReaderProperty, errorText)
        Return magneticCardCode
    End Function

    ''' <summary>
    ''' Without a staff barcode reader setting, the whole extracted text becomes the user name and
    ''' the password is blank. With a setting, both the extracted text and the raw input are handed
    ''' to the parser, which fills userName and password. The extraction's errorText is not used
    ''' here.
    ''' </summary>
    Public Shared Sub RetrieveUserNamePasswordFromInputText(inputText As String, ByRef userName As String, ByRef password As String)
        Dim errorText As String = ""
        Dim staffInputText As String

        staffInputText = pRoMiSeUtil.pRoMiSeUtil.ExtractTextFromMagneticFormat(inputText, clsUtilData.POSMagneticReaderProperty, errorText)
        If (clsUtilData.POSStaffBarCodeReaderSetting Is Nothing) Then
            userName = staffInputText
            password = ""
        Else
            pRoMiSeUtil.pRoMiSeUtil.ExtractStaffUserNamePasswordTextFromReadingSetting(staffInputText, inputText _
         , clsUtilData.POSStaffBarCodeReaderSetting, userName, password)
        End If
    End Sub

#End Region
#Region "Wireless Account From CSV "
    ''' <summary>
    ''' Each call creates a new import module bound to the shared connection; that module performs
    ''' the CSV import itself.
    ''' </summary>
    Public Sub WirelessAccount_InsertAccountFromCSV()
        Dim objInsertHotSpot As POSInsertHotSpotAccount.POSInsertAccountModule
        objInsertHotSpot = New POSInsertHotSpotAccount.POSInsertAccountModule(clsVariable.POSDBUtil, clsVariable.POSConn)
        Call objInsertHotSpot.InsertHotSpotAccountFromCSV()
    End Sub
#End Region
#Region "Other Utility"
    ''' <summary>
    ''' Each call builds a new utility object on the shared connection and hands control to it.
    ''' </summary>
    Public Sub FrontOtherUtility()
        Dim objPOSOtherUtility As POSOtherUtility.POSOtherUtility
        objPOSOtherUtility = New POSOtherUtility.POSOtherUtility(clsVariable.POSDBUtil, clsVariable.POSConn)
        Call objPOSOtherUtility.FrontOtherUtilityFunction()
    End Sub
#End Region

#Region "Display UnComplete Delivery Transation List From Customer'sPhone"
    ''' <summary>
    ''' Each call creates a new POSReprintAndVoid on the shared connection and passes the customer
    ''' ID and row count straight through.
    ''' </summary>
    Public Function DisplayDeliveryTransactionListFromCustomerID(ByVal customerID As Integer, _
                              ByVal noOfRowForDisplay As Integer) As List(Of Data_PaidTransactionDetail)
        Dim cPOSReprintAndVoid As POSReprintAndVoidModule.POSReprintAndVoid = New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)
        Return cPOSReprintAndVoid.SearchTransactionListFromCustomerID(customerID, noOfRowForDisplay)
    End Function

    ''' <summary>
    ''' Same pattern as above, keyed by the transaction ID and computer ID pair.
    ''' </summary>
    Public Function DisplayPaidOrderDetailAndPaymentList(ByVal transactionID As Integer, _
                                                ByVal computerID As Integer) As List(Of Data_PaidOrderDetail)
        Dim cPOSReprintAndVoid As POSReprintAndVoidModule.POSReprintAndVoid = New POSReprintAndVoidModule.POSReprintAndVoid(clsVariable.POSDBUtil, clsVariable.POSConn)
        Return cPOSReprintAndVoid.DisplayPaidOrderDetailList(transactionID, computerID)
    End Function

#End Region

#Region "Staff LogIn/LogOut"
    ''' <summary>
    ''' The ByRef computer name and login time are passed through to TransactionModule to fill.
    ''' </summary>
    Public Function StaffLogInOut_CheckAndInsertStaffLogIn(ByVal staffID As Integer, ByRef currentLogInComputerName As String, _
                                                           ByRef currentLogInTime As Date) As Boolean
        Return TransactionModule.StaffLogInOut_CheckAndInsertStaffLogInAt1Time(clsVariable, staffID, currentLogInComputerName, currentLogInTime)
    End Function

    ''' <summary>
    ''' Records the logout for this computer, taking the date part from the POS business date and
    ''' the time from the server clock; the trailing 1 is passed through unchanged. Always returns
    ''' True, whatever the update does.
    ''' </summary>
    Public Function StaffLogInOut_UpdateStaffLogForLogOut(ByVal staffID As Integer) As Boolean
        POSTransactionSQL.UpdateStaffLogOutDetail(clsVariable.POSDBUtil, clsVariable.POSConn, staffID, clsUtilData.POSComputerID, _
         pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate), _
         pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)), 1)
        Return True
    End Function
#End Region

#Region "CRM Feature"
    ''' <summary>
    ''' Uses the server time and a zero decimal argument; the points awarded come back through
    ''' returnRewardPoint.
    ''' </summary>
    Public Function CRMFeature_ActivateMember_AutoInsertRewardPoint(ByVal memberID As Integer, ByVal updateStaffID As Integer, ByRef returnRewardPoint As Decimal, ByRef resultText As String) As Boolean
        Dim strCurrentDateTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        Return POSRedeemPoint.POSRewardAndRedeemPoint.InsertRewardPointWhenActivateMembner(clsVariable.POSDBUtil, clsVariable.POSConn, _
                               clsUtilData.POSShopID, memberID, updateStaffID, strCurrentDateTime, clsUtilData.POSComputerID, System.Decimal.Zero, returnRewardPoint, resultText)
    End Function

    ''' <summary>
    ''' The four CRM wrappers differ only in the two integer codes passed to
    ''' CRM_InsertMemberSyncDataAndActionLog: activate uses 1 and 3, add uses 2 and 1, delete uses 2
    ''' and 4, and update uses 2 and 2.
    ''' </summary>
    Public Function CRMFeature_ActivateMember_SaveSyncAndActionLog(ByVal memberID As Integer, ByVal activateNote As String, ByVal activateStaffID As Integer, ByRef resultText As String) As Boolean
        Return TransactionModule.CRM_InsertMemberSyncDataAndActionLog(clsVariable, memberID, 1, 3, activateNote, activateStaffID, resultText)
    End Function

    Public Function CRMFeature_AddNewMember_SaveSyncAndActionLog(ByVal memberID As Integer, ByVal newMemberNote As String, ByVal addStaffID As Integer, ByRef resultText As String) As Boolean
        Return TransactionModule.CRM_InsertMemberSyncDataAndActionLog(clsVariable, memberID, 2, 1, newMemberNote, addStaffID, resultText)
    End Function

    Public Function CRMFeature_DeleteMember_SaveSyDcAndActionLog(ByVal memberID As Integer, ByVal deleteNote As String, ByVal deleteStaffID As Integer, ByRef resultText As String) As Boolean
        Return TransactionModule.CRM_InsertMemberSyncDataAndActionLog(clsVariable, memberID, 2, 4, deleteNote, deleteStaffID, resultText)
    End Function

    Public Function CRMFeature_UpdateMember_SaveSyncAndActionLog(ByVal memberID As Integer, ByVal updateNote As String, ByVal updateStaffID As Integer, ByRef resultText As String) As Boolean
        Return TransactionModule.CRM_InsertMemberSyncDataAndActionLog(clsVariable, memberID, 2, 2, updateNote, updateStaffID, resultText)
    End Function
#End Region

#Region "GARLARIA FEATURE"
    ''' <summary>
    ''' Opens the counter-service form modally, so control returns only after the form is closed.
    ''' </summary>
    Public Sub GARLARIA_CounterServiceFeature()
        Dim frmGARLARIACounterService As frmCounterService = New frmCounterService(clsVariable)
        frmGARLARIACounterService.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the privilege form modally, with 0 as its second constructor argument.
    ''' </summary>
    Public Sub GARLARIA_MemberUsePrivilege()
        Dim frmGARLARIAUsePriv As frmGARLARIAUsePrivilege = New frmGARLARIAUsePrivilege(clsVariable, 0)
        frmGARLARIAUsePriv.ShowDialog()
    End Sub

#End Region

#Region "PTT DEPOSITCASH"
    ''' <summary>
    ''' Does nothing unless the deposit-cash feature is on. Otherwise it checks the cash amount for
    ''' the current POS business date, with True and the DepositCash purpose.
    ''' </summary>
    Public Sub DepositCash_CheckForDepositCash()
        If (clsUtilData.POSDepositCashSetting.HasDepositCashFeature = False) Then
            Exit Sub
        End If
        DepositCashModule.CheckCashAmountAndDepositCash(clsVariable, True, POSTypeClass.DepositCashFor.DepositCash, clsUtilData.POSCurrentDate)
    End Sub

#End Region

#Region "PTT Loyalty"
    ''' <summary>
    ''' Both loyalty methods return at once when the loyalty feature is off, so callers need not
    ''' check the flag themselves.
    ''' </summary>
    Public Sub PTT_Loyalty_ManageLoyalty()
        If (clsUtilData.POSPTTProperty.HasLoyaltyFeature = False) Then
            Exit Sub
        End If
        clsUtilData.POSPTTProperty.PTTLoyalty_ManagePTTLoyalty()
    End Sub

    Public Sub PTT_Loyalty_ReSendUnSuccessDataToLoyaltySystem()
        If (clsUtilData.POSPTTProperty.HasLoyaltyFeature = False) Then
            Exit Sub
        End If
        clsUtilData.POSPTTProperty.PTTLoyalty_RunReSendUnSuccessDataToLoyaltyProcess()
    End Sub
#End Region

#Region "Export Data From Front To Other System"
#Region "Export Data From Front To Airport System"
    ''' <summary>
    ''' The airport and generic export members only forward clsVariable to
    ''' ExportDataToTextFileModule.
    ''' </summary>
    Public Function Airport_HasExportSaleDataFeature() As Boolean
        Return ExportDataToTextFileModule.Airport_HasExportSaleDataFeature(clsVariable)
    End Function

    Public Sub Airport_ExportSaleDataToTextFile()
        ExportDataToTextFileModule.Airport_ExportSaleDataToTextFile(clsVariable)
    End Sub
#End Region

#Region "LogIn Logout to AOT System"
    ''' <summary>
    ''' On failure the AOT error is shown in a message box before returning False; the logout method
    ''' below works the same way.
    ''' </summary>
    Public Function AOT_LogInToAOTSystem() As Boolean
        Dim errorText As String = ""
        If (clsUtilData.POSExportToOtherSystem.AOT_SendLogIn(errorText) = False) Then
            POSFrontAuthorizeAndMessage.MessageDialog(errorText, "", MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    Public Function AOT_LogOutToAOTSystem() As Boolean
        Dim errorText As String = ""
        If (clsUtilData.POSExportToOtherSystem.AOT_SendLogOut(errorText) = False) Then
            POSFrontAuthorizeAndMessage.MessageDialog(errorText, "", MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The configuration is applied to the shared export object held in clsUtilData.
    ''' </summary>
    Public Sub AOT_SetShopAndComputerConfig()
        clsUtilData.POSExportToOtherSystem.AOT_SetConfigSetting()
    End Sub
#End Region
#End Region

#Region "Export Other File"
    Public Function ExportFile_HasDisplayExportSaleToTextFileButton() As Boolean
        Return ExportDataToTextFileModule.HasDisplayExportSaleToTextFileButton(clsVariable)
    End Function

    Public Sub ExportFile_ExportSaleToTextFile()
        ExportDataToTextFileModule.ExportDataFromPOSToTextFile(clsVariable)
    End Sub

#End Region

#Region "Material Minimum Stock"
    ''' <summary>
    ''' The startup variant passes True and lets the inventory module set bolExitProgram; the
    ''' display variant below passes False for both arguments.
    ''' </summary>
    Public Sub MaterialMinimumStock_CheckAndDisplayMinimumStockWhenStartProgram(ByRef bolExitProgram As Boolean)
        InventoryModule.CheckAndDisplayMaterialMinimumStock(clsVariable, True, bolExitProgram)
    End Sub

    Public Sub MaterialMinimumStock_DisplayMinimumStock()
        InventoryModule.CheckAndDisplayMaterialMinimumStock(clsVariable, False, False)
    End Sub
#End Region

End Class
