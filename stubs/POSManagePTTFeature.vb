' Stand-in for the maker's POSManagePTTFeature library (the PTT / TELROMEX loyalty programme and its web
' service), rebuilt from its callers in src/. src reaches it through FrontUtil.clsUtilData.POSPTTProperty,
' the front end's instance of POSPTTFeature.
' PLAIN STAND-IN: nothing is sent to the loyalty system. Each call appends one line to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb) and returns what lets its caller go on.

Namespace POSManagePTTFeature

    Public Class POSPTTFeature

        ''' <summary>Whether the shop uses the loyalty programme; plain storage, set by whoever fills the front-end state.</summary>
        Public HasLoyaltyFeature As Boolean

        Public Sub PTTLoyalty_ManagePTTLoyalty()
            StandInLog.Write("POSPTTFeature.PTTLoyalty_ManagePTTLoyalty")
        End Sub

        Public Sub PTTLoyalty_RunReSendUnSuccessDataToLoyaltyProcess()
            StandInLog.Write("POSPTTFeature.PTTLoyalty_RunReSendUnSuccessDataToLoyaltyProcess")
        End Sub

        Public Sub PTTLoyalty_SettlementWhenCloseEndDay(ByVal isAutoEndDay As Boolean)
            StandInLog.Write("POSPTTFeature.PTTLoyalty_SettlementWhenCloseEndDay", "Flag=" & isAutoEndDay)
        End Sub

        Public Sub TELROMEXLoyalty_CheckAndInsertLoyaltyCardForTransaction(ByVal transDetail As POSTypeClass.Data_TransactionDetail,
                                                                           ByVal paymentDetailList As List(Of POSTypeClass.PaymentDetail_Data))
            StandInLog.Write("POSPTTFeature.TELROMEXLoyalty_CheckAndInsertLoyaltyCardForTransaction", StandInLog.Fields(transDetail, "TransactionID", "ComputerID"))
        End Sub

        ''' <summary>Stand-in: returns True; resultText is left as the caller gave it.</summary>
        Public Function TELROMEXLoyalty_SendLoyaltyDataToWebservice(ByVal transactionID As Integer, ByVal computerID As Integer,
                                                                    ByVal sessionID As Integer, ByVal sessionComputerID As Integer,
                                                                    ByRef resultText As String) As Boolean
            StandInLog.Write("POSPTTFeature.TELROMEXLoyalty_SendLoyaltyDataToWebservice", "TransactionID=" & transactionID, "ComputerID=" & computerID,
                             "SessionID=" & sessionID)
            Return True
        End Function

    End Class

End Namespace
