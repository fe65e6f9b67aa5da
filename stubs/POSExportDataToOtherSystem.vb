' Stand-in for the maker's POSExportDataToOtherSystem library (sending sale data to other companies'
' systems: airport and end-of-day text files, TR Cloud, BuzzeBee, AOT), rebuilt from its callers in src/.
' PLAIN STAND-IN: nothing is sent or written. Each call returns what lets its caller go on and appends one
' line naming the call and its key values to the stand-in log (StandInLog, stubs/POSPrintReceiptModule.vb).

Namespace POSExportDataToOtherSystem

    Public Class POSExportDataToOtherSystem

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        ''' <summary>
        ''' Which other system the shop exports to. Read by src through FrontUtil.clsUtilData.POSExportToOtherSystem
        ''' (the front end's long-lived instance of this class); plain storage.
        ''' </summary>
        Public ExportForSystemType As POSTypeClass.ExportDataToOtherSystemType

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        Public Sub Airport_ExportSaleDataToTextFile()
            StandInLog.Write("POSExportDataToOtherSystem.Airport_ExportSaleDataToTextFile")
        End Sub

        Public Sub ExportSaleDataToTextFileWhenEndDay(ByVal shopID As Integer, ByVal saleDate As Date)
            StandInLog.Write("POSExportDataToOtherSystem.ExportSaleDataToTextFileWhenEndDay", "ShopID=" & shopID, "SaleDate=" & saleDate.ToString("yyyy-MM-dd"))
        End Sub

        Public Sub TRCloud_ExportTransactionData_OneTransactionByThread(ByVal transactionID As Integer, ByVal computerID As Integer)
            StandInLog.Write("POSExportDataToOtherSystem.TRCloud_ExportTransactionData_OneTransactionByThread", "TransactionID=" & transactionID, "ComputerID=" & computerID)
        End Sub

        Public Sub TRCloud_ExportTransactionData_NotSendData(ByVal shopID As Integer, ByVal sessionDate As Date)
            StandInLog.Write("POSExportDataToOtherSystem.TRCloud_ExportTransactionData_NotSendData", "ShopID=" & shopID, "SessionDate=" & sessionDate.ToString("yyyy-MM-dd"))
        End Sub

        Public Sub BuzzeBee_ExportMemberSaleData_OneTransactionByThread(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal isResend As Boolean)
            StandInLog.Write("POSExportDataToOtherSystem.BuzzeBee_ExportMemberSaleData_OneTransactionByThread", "TransactionID=" & transactionID, "ComputerID=" & computerID, "Flag=" & isResend)
        End Sub

        Public Sub AOT_SetConfigSetting()
            StandInLog.Write("POSExportDataToOtherSystem.AOT_SetConfigSetting")
        End Sub

        ''' <summary>Stand-in: returns True; errorText is left as the caller gave it.</summary>
        Public Function AOT_SendLogIn(ByRef errorText As String) As Boolean
            StandInLog.Write("POSExportDataToOtherSystem.AOT_SendLogIn")
            Return True
        End Function

        ''' <summary>Stand-in: returns True; errorText is left as the caller gave it.</summary>
        Public Function AOT_SendLogOut(ByRef errorText As String) As Boolean
            StandInLog.Write("POSExportDataToOtherSystem.AOT_SendLogOut")
            Return True
        End Function

        ''' <summary>Stand-in: returns True; rcCode and resultText are left as the caller gave them.</summary>
        Public Function AOT_RequestRCCode(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal isNewRequest As Boolean,
                                          ByVal requestType As Integer, ByVal isOtherReceipt As Boolean, ByVal staffID As Integer,
                                          ByVal referenceText As String, ByRef rcCode As String, ByRef resultText As String) As Boolean
            StandInLog.Write("POSExportDataToOtherSystem.AOT_RequestRCCode", "TransactionID=" & transactionID, "ComputerID=" & computerID,
                             "RequestType=" & requestType, "StaffID=" & staffID)
            Return True
        End Function

        ''' <summary>Stand-in: returns True; resultText is left as the caller gave it.</summary>
        Public Function AOT_ConfirmRCCode(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal confirmType As Integer, ByRef resultText As String) As Boolean
            StandInLog.Write("POSExportDataToOtherSystem.AOT_ConfirmRCCode", "TransactionID=" & transactionID, "ComputerID=" & computerID, "ConfirmType=" & confirmType)
            Return True
        End Function

        Public Sub AOT_ClearSendDataLogWnenEndDay(ByVal saleDate As Date)
            StandInLog.Write("POSExportDataToOtherSystem.AOT_ClearSendDataLogWnenEndDay", "SaleDate=" & saleDate.ToString("yyyy-MM-dd"))
        End Sub

    End Class

End Namespace
