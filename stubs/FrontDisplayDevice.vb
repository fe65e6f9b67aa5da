' Stand-in for the maker's FrontDisplayDevice library (the customer-facing pole display at the till),
' rebuilt from its callers in src/.
' PLAIN STAND-IN: nothing is displayed; each call appends one line with the amounts to the stand-in log
' (StandInLog, stubs/POSPrintReceiptModule.vb) and returns.

Namespace FrontDisplayDevice

    Public Class FrontDisplayDevice

        Public Shared Sub DisplayDefaultTextInDisplayDevice()
            StandInLog.Write("FrontDisplayDevice.DisplayDefaultTextInDisplayDevice")
        End Sub

        Public Shared Sub DisplayTotalPriceToDisplayDevice(ByVal totalProductAmount As Decimal, ByVal grandTotalPrice As Decimal)
            StandInLog.Write("FrontDisplayDevice.DisplayTotalPriceToDisplayDevice", "TotalProductAmount=" & totalProductAmount, "GrandTotalPrice=" & grandTotalPrice)
        End Sub

        Public Shared Sub DisplayPaymentToDisplayDevice(ByVal totalProductAmount As Decimal, ByVal grandTotalPrice As Decimal,
                                                        ByVal totalPayPrice As Decimal, ByVal totalCashChange As Decimal)
            StandInLog.Write("FrontDisplayDevice.DisplayPaymentToDisplayDevice", "TotalProductAmount=" & totalProductAmount, "GrandTotalPrice=" & grandTotalPrice,
                             "TotalPayPrice=" & totalPayPrice, "CashChange=" & totalCashChange)
        End Sub

    End Class

End Namespace
