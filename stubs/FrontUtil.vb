' Stand-in for the maker's FrontUtil library: the state the restaurant front-end program keeps
' for its whole run (shop, computer, staff, sale date, properties, settings) as shared fields of
' clsUtilData, and the language texts of POSLanguageFunction; rebuilt from its callers in src/.
' The fields hold only defaults (0, Nothing, empty, settings switched off); the host program
' and the tests set them from database rows.
Namespace FrontUtil

    ''' <summary>The function a front-end computer runs as (ComputerName.POSFunction); 0 is an ordinary POS.</summary>
    Public Enum ProgramFunction
        FrontViewOnly = 1
        TrainingMode = 2
        ReverseTrainingMode = 3
        E_DATA_SENDER = 4
    End Enum

    Public Class clsUtilData

        '==== Kinds and settings records ======================================================

        ''' <summary>Which build of the front-end program is running; 0 (the default) is the ordinary front.</summary>
        Public Enum ProgramFor
            k_Production_Program = 1
            Kiosk = 2
        End Enum

        ''' <summary>Which language a product name is shown in.</summary>
        Public Enum CurrentLangIDFor
            AlternateLanguage
        End Enum

        ''' <summary>Cash-deposit feature: limit and running amounts of the current session.</summary>
        Public Class DepositCashSetting_Data
            Public HasDepositCashFeature As Boolean
            Public CalculateOnlyInCurrentSession As Boolean
            Public ClearDepositWhenCloseSession As Integer
            Public DepositAmount As Decimal
            Public CurrentCashSaleAmount As Decimal
            Public CurrentDepositAmount As Decimal
        End Class

        Public Class EVoucherSetting_Data
            Public HasEVoucherFeature As Boolean
        End Class

        Public Class Link2OtherSystem_Data
            Public HasValueDesignCashCardFeature As Boolean
        End Class

        Public Class ConvertNPromoToBonusProduct_Data
            Public IsConvertData As Boolean
        End Class

        ''' <summary>How a scanned material barcode splits into code, amount and price.</summary>
        Public Class BarcodeReadingSetting_Data
            ''' <summary>-1 means no barcode reading setting (the caller tests for -1).</summary>
            Public CodeStartPosition As Integer = -1
        End Class

        ''' <summary>
        ''' Where a staff card or barcode read holds the user name and the password: start (0 for the first character) and
        ''' length (0: to the end) in the text the read gives (a card's code, a barcode as it is).
        ''' </summary>
        Public Class StaffBarCodeReaderSetting_Data
            Public UserNameStartPosition As Integer
            Public UserNameLength As Integer
            Public PasswordStartPosition As Integer
            Public PasswordLength As Integer
        End Class

        ''' <summary>One sale mode of ordering from the web API.</summary>
        Public Class OrderingFromWebAPISaleMode_Data
            Public APISaleType As Integer
            Public ToSaleMode As Integer
            Public AutoSubmitOrderWhenAddOrder As Boolean
        End Class

        '==== Shop, computer, staff and day ====================================================

        Public Shared POSShopID As Integer
        Public Shared POSComputerID As Integer
        Public Shared POSInvID As Integer
        Public Shared POSStaffData As POSTypeClass.Data_StaffDetail
        Public Shared POSCurrentDate As Date
        Public Shared POSCurrentSessionID As Integer
        Public Shared POSCurrentSessionDate As Date
        Public Shared POSShopOpenTime As Date
        Public Shared POSShopCloseTime As Date
        Public Shared POSCurrentInterface As POSTypeClass.ShopType
        Public Shared POSFunction As ProgramFunction
        Public Shared POSFrontProgramFor As ProgramFor
        Public Shared POSMainSystemCompany As POSTypeClass.MainSystemForCompany
        ''' <summary>Main-system company type of the Chinese head-office system: no MainSystemForCompany member carries it.</summary>
        Public Const POSMainSystemCompanyType_Chinese As Integer = 100

        '==== Property rows and tables (filled from the database) ==============================

        ''' <summary>Program properties: columns PropertyID, PropertyValue, PropertyTextValue.</summary>
        Public Shared POSProgramPropertyList As New DataTable()
        ''' <summary>The shop's property row, read by column name.</summary>
        Public Shared POSShopProperty As DataRow
        ''' <summary>The main (head office) property row, read by column name.</summary>
        Public Shared POSMainProperty As DataRow
        Public Shared POSDefaultMainProperty As DataRow
        ''' <summary>This computer's property row, read by column name.</summary>
        Public Shared POSComputerProperty As DataRow
        ''' <summary>One row per sale mode of the shop (column SaleMode, PrefixQueue, ...).</summary>
        Public Shared POSShopSaleModeProperty As New DataTable()
        ''' <summary>One row per sale mode for the kitchen display (SaleMode, InsertDataToKDSTransactionAfterPaid).</summary>
        Public Shared POSKDSSaleModeProperty As New DataTable()
        ''' <summary>Column lists of tables, for checking whether a column exists.</summary>
        Public Shared dtOrderTransactionField As New DataTable()
        Public Shared dtProductField As New DataTable()
        Public Shared dtHistoryOfMoveTableField As New DataTable()
        Public Shared dtHistoryOfMoveOrderDetailField As New DataTable()

        '==== Settings ==========================================================================

        Public Shared POSShopVAT As Decimal
        Public Shared POSServiceCharge As Decimal
        Public Shared POSServiceChargeType As Integer
        Public Shared POSResetReceiptType As Integer
        Public Shared POS2ReceiptAccountType As POSTypeClass.ReceiptAccountType
        Public Shared POSCloneTransactionType As POSTypeClass.CloneTransactionType
        Public Shared POSCreateReferenceNoForTransaction As Integer
        ''' <summary>0 prints receipts in full; above 0 only what is flagged for the small receipt.</summary>
        Public Shared POSPrintFunction As Integer
        Public Shared POSBuffet_AddOrderAfterPaidTransaction As Integer
        Public Shared POSBuffet_SaveNoCustomerByBuffetProductType As Integer
        Public Shared POSExportMemberTextFileWhenFinishPayment As Integer
        Public Shared POSJobOrderToDBFeature As Integer
        Public Shared POSPromotionPackageFeature As Integer
        Public Shared POSLangIDForProductNameIn2dScreen As Integer
        Public Shared POSPrintProductNameLangIDInReceipt As Integer
        Public Shared noRangeInHour As Integer
        Public Shared noMinuteInRange As Integer
        Public Shared POSDisplayOrderAtEndOfList As Boolean
        Public Shared POSUseLockTableFunction As Boolean
        Public Shared POSUseDatabaseForEachTerminal As Boolean
        Public Shared POSSaveToLogFile As Boolean
        Public Shared POSRecordDetailWhenPrintReceipt As Boolean
        Public Shared POSCalculateAllStepProcessTime As Boolean
        Public Shared POSCheckNewChangeWhenPrintBillDetail As Boolean
        Public Shared POSCheckProductCanOrderTogetherFeature As Boolean
        Public Shared POSCRMFeature As Boolean
        Public Shared POSDiscountFromRedeemPoint As Boolean
        Public Shared POSHasCashOutFeature As Boolean
        Public Shared POSHasComanchePMSHotelSystem As Boolean
        Public Shared POSHasKDSSystem As Boolean
        Public Shared POSHasOfflineMemberForReward As Boolean
        Public Shared POSHasPMSHotelSystem As Boolean
        Public Shared POSHasPrepaidCardFeature As Boolean
        Public Shared POSHasRedeemPoint As Boolean
        Public Shared POSHasSCDPromotion As Boolean
        Public Shared POSHasShopExpenseFeature As Boolean
        Public Shared POSOrderingFromWebAPIFeature As Boolean
        Public Shared HasSaleMode_Deposit As Boolean
        Public Shared CMCPMS_ExportUsageStockToTextFile As Boolean

        Public Shared POSDepositCashSetting As New DepositCashSetting_Data()
        Public Shared POSEVoucherSetting As New EVoucherSetting_Data()
        Public Shared POSLink2OtherSystem As New Link2OtherSystem_Data()
        Public Shared POSConvertNPromoToBonusProduct As New ConvertNPromoToBonusProduct_Data()
        Public Shared POSBarcodeReadingSetting As New BarcodeReadingSetting_Data()
        Public Shared POSOrderingFromWebAPISaleModeList As New List(Of OrderingFromWebAPISaleMode_Data)()
        Public Shared DepositSaleMode_ConfigSetting As New POSTypeClass.DepositSaleModeSetting_Data()
        ''' <summary>Magnetic card reader format; Nothing when none is set.</summary>
        Public Shared POSMagneticReaderProperty As Object
        ''' <summary>Staff card reader format; Nothing when none is set.</summary>
        Public Shared POSStaffBarCodeReaderSetting As StaffBarCodeReaderSetting_Data
        Public Shared POSReceiptPrinter As POSTypeClass.ReceiptPrinterDetail_Data
        ''' <summary>
        ''' The link to the export system (AOT, TR Cloud ...), set by the host to the export
        ''' library's object; its type is not named by the callers, so it is used late-bound.
        ''' </summary>
        Public Shared POSExportToOtherSystem As Object
        ''' <summary>The PTT loyalty link, set by the host to the PTT library's object (late-bound).</summary>
        Public Shared POSPTTProperty As Object

        '==== Display formats ==================================================================

        Public Shared StringFormat_Amount As String = ""
        Public Shared StringFormat_Price As String = ""
        Public Shared StringFormat_Date As String = ""
        Public Shared StringFormat_Time As String = ""
        Public Shared StringFormat_PrintReceiptDateTime As String = ""
        Public Shared CurrentCultureString As String = ""

        '==== Functions ========================================================================

        ''' <summary>The ProgramFunction of a ComputerName.POSFunction value.</summary>
        Public Shared Function GetComputerPOSFunction(ByVal posFunction As Integer) As ProgramFunction
            Return CType(posFunction, ProgramFunction)
        End Function

        ''' <summary>The language in which product names are shown: the program's current language.</summary>
        Public Shared Function GetCurrentLangIDForProductName() As Integer
            Return POSLanguageFunction.POSLangID
        End Function

        ''' <summary>
        ''' Appends one line (time, text, extra text) to the day's log file, Log\FrontLog_yyyyMMdd.txt
        ''' under the program's folder. Logging never stops the caller: write errors are ignored.
        ''' </summary>
        Public Shared Sub WriteDataToLogFile(ByVal logText As String, ByVal extraText As String)
            Try
                Dim folder As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log")
                IO.Directory.CreateDirectory(folder)
                Dim fileName As String = IO.Path.Combine(folder, "FrontLog_" & Date.Now.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture) & ".txt")
                Dim line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & " " & logText
                If Not String.IsNullOrEmpty(extraText) AndAlso extraText.Trim() <> "" Then line &= " " & extraText
                IO.File.AppendAllText(fileName, line & Environment.NewLine)
            Catch ex As IO.IOException
            Catch ex As UnauthorizedAccessException
            End Try
        End Sub

        Public Shared Function CreateSplitTableName(ByVal tableName As String, ByVal splitNo As Integer) As String
            ' Split 0 is the original bill, shown under the table's own name; split n as "T5-n".
            Return If(splitNo = 0, tableName, tableName & "-" & splitNo)
        End Function

        Public Shared Function GetTableNoForPrintReceipt(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                         ByVal transDetail As POSTypeClass.Data_TransactionDetail) As String
            ' The names of the bill's tables (several when combined), in the order they were added.
            Dim dt As DataTable = StubSql.Query(objCnn, "Select t.TableName From TableNoForOrder tf Inner Join TableNo t On t.TableID = tf.TableNo " & _
                                                "Where tf.TransactionID = @p0 AND tf.ComputerID = @p1 Order By tf.InputID", _
                                                transDetail.TransactionID, transDetail.ComputerID)
            Return String.Join(", ", dt.Rows.Cast(Of DataRow)().Select(Function(r) r("TableName").ToString()))
        End Function

        Public Shared Function ListSpecificPaymentDataTable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                            ByVal payTypeIDList As String) As DataTable
            ' The pay types (PayType rows) of a comma-separated list of IDs.
            Dim values As New List(Of Object)
            Return StubSql.Query(objCnn, "Select * From PayType Where PayTypeID In (" & StubSql.InList(payTypeIDList, values) & ") Order By PayTypeID", values.ToArray())
        End Function

        Public Shared Sub OpenCashDrawer()
            StandInLog.Write("clsUtilData.OpenCashDrawer", "ComputerID=" & POSComputerID)
        End Sub

        Public Shared Function PrintDocumentDefaultPrinter(ByVal printerSettings As System.Drawing.Printing.PrinterSettings) As String
            ' Points the settings at the machine's default printer and gives its name.
            printerSettings.PrinterName = New System.Drawing.Printing.PrinterSettings().PrinterName
            Return printerSettings.PrinterName
        End Function

        Public Shared Sub RefreshCurrentDepositCashAmount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection)
            ' The cash held is counted again from the cash payments (pay type 1) of the bills paid in the current session on
            ' this computer (front and real rows, each once); deposits are kept nowhere but here, so none are counted yet.
            POSDepositCashSetting.CurrentCashSaleAmount = CDec(StubSql.Query(objCnn, "Select IfNull(Sum(PayPrice), 0) From (" & _
                "Select p.TransactionID, p.ComputerID, p.PayDetailID, p.PayPrice From PayDetailFront p Join OrderTransactionFront t On t.TransactionID = p.TransactionID " & _
                "AND t.ComputerID = p.ComputerID Where t.SessionID = @p0 AND t.CloseComputerID = @p1 AND t.TransactionStatusID = @p2 AND p.PayTypeID = 1 Union " & _
                "Select p.TransactionID, p.ComputerID, p.PayDetailID, p.PayPrice From PayDetail p Join OrderTransaction t On t.TransactionID = p.TransactionID " & _
                "AND t.ComputerID = p.ComputerID Where t.SessionID = @p0 AND t.CloseComputerID = @p1 AND t.TransactionStatusID = @p2 AND p.PayTypeID = 1) cash",
                POSCurrentSessionID, POSComputerID, CInt(POSTypeClass.TransactionStatus.PaySuccess)).Rows(0)(0))
            POSDepositCashSetting.CurrentDepositAmount = 0
        End Sub

        Public Shared Sub SendMessageToPrintManager(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                    ByVal transactionID As Integer, ByVal computerID As Integer,
                                                    ByVal fromComputerID As Integer, ByVal staffID As Integer,
                                                    ByVal tableID As Integer, ByVal messageText As String)
            ' The print manager is another program: a plain stand-in.
            StandInLog.Write("clsUtilData.SendMessageToPrintManager", "TransactionID=" & transactionID, "ComputerID=" & computerID, _
                             "FromComputerID=" & fromComputerID, "StaffID=" & staffID, "TableID=" & tableID, "Message=" & messageText)
        End Sub

        Public Shared Sub SetAllPropertyBySaleMode(ByVal saleMode As Integer)
            ' The service charge rate follows the sale mode of the bill when the shop sets one for it.
            For Each row As DataRow In POSShopSaleModeProperty.Select("SaleMode = " & saleMode)
                If Not IsDBNull(row("ServiceChargePercent")) Then POSServiceCharge = CDec(row("ServiceChargePercent"))
            Next
        End Sub

        Public Shared Function SetCustomerDetailData(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                     ByVal transactionRow As DataRow) As POSTypeClass.Data_CustomerDetail
            ' The bill's member (MemberDiscountID) with the name kept in Members.
            Dim customer As New POSTypeClass.Data_CustomerDetail()
            If IsDBNull(transactionRow("MemberDiscountID")) Then Return customer
            customer.iMemberID = CInt(transactionRow("MemberDiscountID"))
            If customer.iMemberID = 0 Then Return customer
            Dim dt As DataTable = StubSql.Query(objCnn, "Select MemberCode, MemberFirstName, MemberLastName From Members Where MemberID = @p0", customer.iMemberID)
            If dt.Rows.Count = 0 Then Return customer
            customer.szMemberCode = dt.Rows(0)("MemberCode").ToString()
            customer.szCustomerFirstName = dt.Rows(0)("MemberFirstName").ToString()
            customer.szCustomerLastName = dt.Rows(0)("MemberLastName").ToString()
            customer.szCustomerFullName = (customer.szCustomerFirstName & " " & customer.szCustomerLastName).Trim()
            Return customer
        End Function

        Public Shared Sub SetPOSComputerPropertyAndPaymentAvailable(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                                    ByVal computerID As Integer, ByVal staffID As Integer)
            POSComputerID = computerID
            Dim dt As DataTable = StubSql.Query(objCnn, "Select * From ComputerName Where ComputerID = @p0", computerID)
            POSComputerProperty = If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Sub

        Public Shared Sub SetPOSMainProperty(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection)
            ' One head-office property row; the default main property is the same row.
            Dim dt As DataTable = StubSql.Query(objCnn, "Select * From MainProperty")
            POSMainProperty = If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
            POSDefaultMainProperty = POSMainProperty
        End Sub

        Public Shared Sub SetProductNameBaseOnCurrentLanguageID(ByVal langIDFor As CurrentLangIDFor, ByVal productTable As DataTable)
            ' Products keep the main-language name in ProductName and the alternate-language name in
            ' ProductName1 (the name pair the add-product callers pass). When the program runs in a
            ' language other than the main one (POSLangID above 1), a row with an alternate name
            ' shows it; a table without ProductName1 keeps its names.
            If productTable Is Nothing OrElse Not productTable.Columns.Contains("ProductName1") Then Return
            If POSLanguageFunction.POSLangID <= 1 Then Return
            For Each row As DataRow In productTable.Rows
                If Not IsDBNull(row("ProductName1")) AndAlso CStr(row("ProductName1")).Trim() <> "" Then row("ProductName") = row("ProductName1")
            Next
        End Sub

        Public Shared Sub SetShopPropertyAndOperateTimeVAT(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                           ByVal shopID As Integer, ByVal computerID As Integer)
            ' The shop is a ProductLevel row; its sale modes are the SaleModeProperty rows of the shop.
            POSShopID = shopID
            Dim dt As DataTable = StubSql.Query(objCnn, "Select * From ProductLevel Where ProductLevelID = @p0", shopID)
            POSShopProperty = If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
            POSShopSaleModeProperty = StubSql.Query(objCnn, "Select * From SaleModeProperty Where ShopID = @p0 Order By SaleMode", shopID)
            If POSShopProperty Is Nothing Then Return
            POSShopOpenTime = Date.Today.Add(CType(POSShopProperty("OpenHour"), TimeSpan))
            POSShopCloseTime = Date.Today.Add(CType(POSShopProperty("CloseHour"), TimeSpan))
            POSShopVAT = CDec(POSShopProperty("VATPercent"))
            POSServiceCharge = CDec(POSShopProperty("ServiceChargePercent"))
        End Sub

        Public Shared Sub SetStaffDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer)
            Dim dt As DataTable = StubSql.Query(objCnn, "Select StaffID, StaffCode, StaffFirstName, StaffLastName From Staffs Where StaffID = @p0", staffID)
            POSStaffData = New POSTypeClass.Data_StaffDetail()
            If dt.Rows.Count = 0 Then Return
            POSStaffData.iStaffID = CInt(dt.Rows(0)("StaffID"))
            POSStaffData.szStaffCode = dt.Rows(0)("StaffCode").ToString()
            POSStaffData.szStaffFirstName = dt.Rows(0)("StaffFirstName").ToString()
            POSStaffData.szStaffLastName = dt.Rows(0)("StaffLastName").ToString()
        End Sub

    End Class

    Public Class POSLanguageFunction

        ''' <summary>The language the program shows its texts in.</summary>
        Public Shared POSLangID As Integer

        ''' <summary>Groups of language texts (first argument of GetLanguageText).</summary>
        Public Enum LanguageGroup
            FrontEnd = 1
        End Enum

        ''' <summary>Forms whose texts are looked up with GetLanguageText.</summary>
        Public Enum LanguageForm
            frmSelectEditVoidTransactionType
        End Enum

        ''' <summary>
        ''' Text number textID of group langGroup in the current language. No language text
        ''' table is kept here, so the caller's default text is returned.
        ''' </summary>
        Public Shared Function GetLanguageText(ByVal langGroup As Integer, ByVal textID As Integer, ByVal defaultText As String) As String
            Return defaultText
        End Function

    End Class

End Namespace
