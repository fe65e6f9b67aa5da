' Decides whether an order may still be edited once its bill detail has been printed, stamps
' buffet start and end times onto a transaction, and prints a bill detail on behalf of the print
' manager. The edit check and the buffet update both depend on shop properties and return True at
' once when their feature is off. Printing resolves a printer ID to a device name, falls back to
' the default printer when needed, and reloads the transaction into a fresh
' Data_TransactionDetail. It then hands that transaction and the built reason data to
' PrintBillDetailProcess. Failures are written to the error log through InsertErrorDetail.
Imports System.Data
Imports POSMySQL
Imports System.Windows.Forms
Imports pRoMiSeIDAndCode
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty
Imports TransferTransAndGenSaleDoc
Imports FrontUtil
Imports POSTypeClass
Imports POSDBSQLFront
Imports POSAuthorizeAndMessageModule

Partial Module TransactionModule

    ''' <summary>
    ''' Returns False when the order may not be changed, and True otherwise. authorizeStaffID
    ''' returns the staff who approved the change, or -1 when permission was refused.
    ''' </summary>
    Friend Function CanUseThisFunctionForThisTransactionIDComputerID(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal curOperation As ManageOrderOperation, ByRef authorizeStaffID As Integer, ByRef resultText As String) As Boolean
        ' A property value of 0 turns the lock off, so every operation is allowed without querying
        ' the transaction.
        If clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail") = 0 Then
            resultText = ""
            Return True
        End If
        ' The signed-in staff member is the default approver. This value stays when no
        ' authorization prompt is needed or when permission is granted.
        authorizeStaffID = clsUtilData.POSStaffData.iStaffID
        Dim r As New Data_POSAuthorize
        Dim dtt As DataTable = POSTransactionSQL.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)
        ' A transaction with no detail row is refused, and resultText is left unchanged.
        If dtt.Rows.Count = 0 Then Return False
        ' The lock only applies once the bill detail has been printed at least once. An unprinted
        ' order falls through to True.
        If dtt.Rows(0).Item("NoPrintBillDetail") > 0 Then
            Dim propertyValue As Object = clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail")
            ' With value 1, adding products or modifiers needs the
            ' AllowEditDataAfterPrintBillDetail permission. Other operations pass.
            If propertyValue = 1 Then
                Select Case curOperation
                    Case ManageOrderOperation.AddNewProductOrModifier
                        ' Desktop callers go through StaffAutorizeThisFunction, which supplies the
                        ' approver ID. Web-service calls cannot prompt, so they only test the
                        ' current staff's permission and set the refusal text themselves.
                        If clsVariable.FromWebService = False Then
                            r = POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "AllowEditDataAfterPrintBillDetail", POSLanguageFunction.GetLanguageText(1, 11, "ไม่อนุญาตให้แก้ไขรายการ"), POSLanguageFunction.GetLanguageText(1, 12, "ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์"), True, False, False, -1)
                            authorizeStaffID = r.AuthorizeStaffID
                        Else
                            If POSFrontAuthorizeAndMessage.StaffHasThisPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "AllowEditDataAfterPrintBillDetail", POSLanguageFunction.GetLanguageText(1, 11, "ไม่อนุญาตให้แก้ไขรายการ"), POSLanguageFunction.GetLanguageText(1, 12, "ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์"), False) = False Then
                                resultText = POSLanguageFunction.GetLanguageText(1, 12, "ไม่สามารถให้แก้ไขรายการได้เพราะท่านไม่มีสิทธิ์")
                                authorizeStaffID = -1
                            End If
                        End If
                        ' -1 from either path means nobody authorized the edit.
                        If authorizeStaffID = -1 Then Return False
                    Case Else
                End Select
            ElseIf propertyValue = 2 OrElse propertyValue = 3 Then
                ' Values 2 and 3 block adding products or modifiers outright, with no override.
                ' Any other property value leaves every operation allowed.
                Select Case curOperation
                    Case ManageOrderOperation.AddNewProductOrModifier
                        resultText = POSLanguageFunction.GetLanguageText(1, 10, "เนื่องจากใบเสร็จนี้ได้ทำการพิมพ์ใบลองบิลแล้ว โปรแกรมไม่อนุญาตให้แก้ไขรายการ")
                        authorizeStaffID = -1
                        Return False

                    Case Else
                End Select
            End If
        End If
        Return True
    End Function

#Region "Shop Buffet Feature.."
    ''' <summary>
    ''' Description
    ''' Purpose:    ตรวจสอบระยะเวลา Buffet ของแต่ละ Buffet Product ในออร์เดอร์
    '''             เพื่อเอาระยะเวลา Buffet น้อยสุดไปใช้ในการคำนวณ เวลา เข้าใช้ บริการ Buffet และ
    '''             เวลา หมด เวลาการเข้าใช้บริการ ของ Buffet (Update ค่าที่ Buffet Order Transaction)
    ''' Create Date: AUG 28, 2010
    ''' </summary>
    ''' <param name="clsVariable">Type:ClassGlobalVariable, IsOptional:=False, IsReference:=ByVal</param>
    ''' <param name="transDetail">Type:Data_TransactionDetail, IsOptional:=False, IsReference:=ByVal</param>
    ''' <returns>Type:Integer</returns>
    Friend Function GetTransactionBuffetTime(ByVal clsVariable As ClassGlobalVariable, ByVal _
                                            transDetail As Data_TransactionDetail) As Integer
        'Buffet Promotion Code
        Dim buffetPromo As String
        ' Builds the comma-separated promotion code list "1, 5" that selects which products count
        ' as buffet items.
        buffetPromo = CStr(1) & ", " & CStr(5)
        ' Returns the shortest buffet duration in minutes among the order's buffet products. The
        ' shop's BuffetTime property is passed along with the promotion list.
        Return POSManageTransaction.GetMinBuffetTimeInEachBuffetProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, buffetPromo, CInt(clsUtilData.POSShopProperty("BuffetTime")), True)
    End Function

    ''' <summary>
    ''' Description
    ''' Purpose:    Set ค่าเริ่มต้น เวลา การเข้าใช้ บริการ ของ Buffet ลงใน Data_TransactionDetail Object
    '''             Set ค่าสิ้นสุด เวลา การเข้าใช้ บริการ ของ Buffet ลงใน Data_TransactionDetail Object
    '''             หลักจาก Set ค่าทั้งสองแล้ว ทำการ Update ค่า ใน Order Transaction ให้ถูกต้อง (5/4/2009)
    ''' Create Date: AUG 28, 2010
    ''' </summary>
    ''' <param name="clsVariable">Type:ClassGlobalVariable, IsOptional:=False, IsReference:=ByVal</param>
    ''' <param name="transDetail">Type:Data_TransactionDetail, IsOptional:=False, IsReference:=ByRef</param>
    ''' <param name="resultText">Type:String, IsOptional:=False, IsReference:=ByRef</param>
    ''' <returns>Type:Boolean</returns>
    Friend Function SetStartEndBuffetTimeWhenPrintBillDetail(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' With the buffet feature off, nothing is stamped and the call succeeds with empty
        ' resultText.
        If clsUtilData.POSShopProperty("HasBuffetFeature") = 0 Then
            resultText = ""
            Return True
        End If

        ' Check Transaction Buffet
        ' This Transaction has Buffet Product or not.
        If POSTransactionSQL.IsBuffetTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID) = False Then
            ' Orders without buffet products also succeed without touching times.
            resultText = ""
            Return True
        End If
        ' The start time is only set while still unset, so a reprint keeps the first start. The
        ' database server's clock is used rather than the local one.
        If transDetail.BeginTime = System.DateTime.MinValue Then
            transDetail.BeginTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        End If
        ' The buffet duration must be computed after BeginTime is fixed, because EndTime is
        ' derived from the pair. Example: BeginTime 18:00 and a 90-minute minimum gives EndTime
        ' 19:30.
        Dim buffetTime As Integer = GetTransactionBuffetTime(clsVariable, transDetail)

        transDetail.EndTime = transDetail.BeginTime.AddMinutes(buffetTime)
        ' Both times are written back to the order transaction in MySQL date-time format. This
        ' keeps the stored order in step with transDetail, which the caller receives ByRef.
        POSTransactionSQL.UpdateBeffetStartEndTimeInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(transDetail.BeginTime), pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(transDetail.EndTime))
        ' When transactions close automatically after payment, the end time and extension fee are
        ' also handled by the order manager. Its failure text passes back through resultText.
        If clsUtilData.POSMainProperty("AutoCloseTransactionAfterPaid") <> 0 Then
            If clsVariable.clsManageOrder.Buffet_SetEndTimeAndCalculateExtentFee(transDetail, buffetTime, resultText) = False Then Return False
        End If

        resultText = ""
        Return True
    End Function
#End Region

#Region "PrintBillDetail From Print Manager Process"
    ''' Purpose     :  Print Bill Detail Set The Printer Name From PrinterID From Database
    ''' Modify Date :  JUL 17, 2010
    Friend Function PrintBillDetailFromPrintManagerProcess(ByVal clsVariable As ClassGlobalVariable, _
                                                           ByVal transID As Integer, _
                                                           ByVal transComID As Integer, _
                                                           ByVal printStaffID As Integer, _
                                                           ByVal printerID As Integer, _
                                                           ByVal printBillReasonText As String, _
                                                           ByVal printBillReasonID() As Integer, _
                                                           ByRef resultText As String _
                                                           ) As Boolean

        ' -1 is refused without printing. IDs 0 and 1 send an empty name, which makes the other
        ' overload use the default printer. Any other ID is looked up in the printer table.
        Select Case printerID
            Case -1
                Return False
            Case 0, 1
                Dim defaultPrinterDevice As String = ""
                Return PrintBillDetailFromPrintManagerProcess(clsVariable, transID, transComID, printStaffID, defaultPrinterDevice, printBillReasonText, printBillReasonID, resultText)
            Case Else
                Dim printerName As String = ""
                Dim printerData As DataTable = POSDBSQLFront.POSUtilSQL.GetPrinter(clsVariable.POSDBUtil, clsVariable.POSConn, printerID)
                ' A missing printer row or a null device name also leaves the name empty, so the
                ' job still reaches the default printer.
                If printerData.Rows.Count = 0 Then
                    printerName = ""
                Else
                    If IsDBNull(printerData.Rows(0).Item("PrinterDeviceName")) Then
                        printerName = ""
                    Else
                        printerName = printerData.Rows(0).Item("PrinterDeviceName")

                    End If
                End If

                Return PrintBillDetailFromPrintManagerProcess(clsVariable, transID, transComID, printStaffID, printerName, printBillReasonText, printBillReasonID, resultText)

        End Select

    End Function

    ''' <summary>
    ''' Does the actual print for a given printer device name. An empty name means the system
    ''' default printer.
    ''' </summary>
    Friend Function PrintBillDetailFromPrintManagerProcess(ByVal clsVariable As ClassGlobalVariable, _
                                                           ByVal transID As Integer, _
                                                           ByVal transComID As Integer, _
                                                           ByVal printStaffID As Integer, _
                                                           ByVal printerName As String, _
                                                           ByVal printBillReasonText As String, _
                                                           ByVal printBillReasonID() As Integer, _
                                                           ByRef resultText As String _
                                                           ) As Boolean

        ' The PrintDocument is used only to validate the chosen name and to obtain the default
        ' printer through its PrinterSettings.
        Dim pDoc As New System.Drawing.Printing.PrintDocument
        If printerName <> "" Then
            pDoc.PrinterSettings.PrinterName = printerName
            ' An unknown or unavailable printer name does not stop printing. The warning is
            ' logged, the default printer is logged as the substitute, and the warning stays in
            ' resultText unless a later call writes it.
            If pDoc.PrinterSettings.IsValid = False Then
                resultText = POSLanguageFunction.GetLanguageText(4, 1, "ไม่พบเครื่องพิมพ์") & " " & printerName & " " & POSLanguageFunction.GetLanguageText(4, 2, "ที่จะใช้สำหรับพิมพ์ใบเสร็จ โปรแกรมจะทำการพิมพ์ผ่าน default printer แทน")
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "PrintBillDetail From Print Manager : " & resultText)
                printerName = clsUtilData.PrintDocumentDefaultPrinter(pDoc.PrinterSettings)
                POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Set PrinterName To Default -> " & printerName)
            End If

        Else
            printerName = clsUtilData.PrintDocumentDefaultPrinter(pDoc.PrinterSettings)
        End If
        Dim checkText As String
        If clsUtilData.POSReceiptPrinter Is Nothing Then
            checkText = "POSReceiptPrinter Is Nothing Function PrintBillDetailFromPrintManagerProcess"
        Else
            checkText = "POSReceiptPrinter Has Value Function PrintBillDetailFromPrintManagerProcess"
        End If
        ' The receipt printer shared through clsUtilData is pointed at the resolved printer. The
        ' staff detail is switched to printStaffID before printing.
        clsUtilData.POSReceiptPrinter.PrinterName = printerName
        clsUtilData.SetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, printStaffID)

        Dim objTrans As New Data_TransactionDetail
        ' Loads the current state of the transaction from the database. The print therefore does
        ' not depend on any detail object the caller holds.
        If RefreshTransactionDetail(clsVariable, transID, transComID, objTrans, 0, resultText) = False Then Return False
        ' Packs the reason text and reason IDs into the authorize data that PrintBillDetailProcess
        ' takes.
        Dim r As Data_POSAuthorize = POSFrontAuthorizeAndMessage.ReturnReasonData(printBillReasonText, printBillReasonID)
        Dim printResult As New List(Of PrintReceiptOrder_Data)
        ' A print failure is logged with the transaction and computer IDs.
        If PrintBillDetailProcess(clsVariable, objTrans, False, r, PrintBillFrom.PrintManager, False, False, printResult, 0, resultText) = False Then
            Dim errorText As String = "Error From Print Bill Detail From Print Manager TransactionID = " & transID & ", ComputerID = " & transComID & ": " & resultText
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorText)
            Return False
        End If
        Return True
    End Function

#End Region

End Module
