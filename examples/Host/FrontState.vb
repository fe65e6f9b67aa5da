''' <summary>
''' What the front-end program sets in clsUtilData at start and log in, before it creates the transaction library:
''' the loaders of FrontUtil read the shop, computer, staff and main properties from the database; the rest is set
''' here. The tests' set-up calls this too. The settings that no table holds (features, formats, deposit sale mode)
''' keep their defaults: a program sets them as its shop needs (README.md lists them).
''' </summary>
Public Module FrontState

    Public Sub LoadFrontState(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection,
                              ByVal shopID As Integer, ByVal computerID As Integer, ByVal staffID As Integer)
        clsUtilData.POSCurrentDate = CDate(dbUtil.List("Select CurDate()", conn).Rows(0)(0))
        clsUtilData.POSProgramPropertyList = dbUtil.List("Select PropertyID, PropertyValue, PropertyTextValue From ProgramProperty", conn)
        clsUtilData.SetPOSMainProperty(dbUtil, conn)
        clsUtilData.SetShopPropertyAndOperateTimeVAT(dbUtil, conn, shopID, computerID)
        clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(dbUtil, conn, computerID, staffID)
        clsUtilData.SetStaffDetail(dbUtil, conn, staffID)
        ' The column lists of the tables that the library checks for optional columns: each table read with no rows.
        clsUtilData.dtOrderTransactionField = dbUtil.List("Select * From OrderTransactionFront Limit 0", conn)
        clsUtilData.dtProductField = dbUtil.List("Select * From Products Limit 0", conn)
        clsUtilData.dtHistoryOfMoveTableField = dbUtil.List("Select * From HistoryOfMoveTable Limit 0", conn)
        clsUtilData.dtHistoryOfMoveOrderDetailField = dbUtil.List("Select * From HistoryOfMoveOrderDetail Limit 0", conn)
        ' The links to other systems (none chosen, loyalty off), read when a bill is paid and at end of day.
        clsUtilData.POSExportToOtherSystem = New POSExportDataToOtherSystem.POSExportDataToOtherSystem(dbUtil, conn)
        clsUtilData.POSPTTProperty = New POSManagePTTFeature.POSPTTFeature()
        ' The receipt printer: the machine's default printer until a job names one.
        clsUtilData.POSReceiptPrinter = New ReceiptPrinterDetail_Data
    End Sub

End Module
