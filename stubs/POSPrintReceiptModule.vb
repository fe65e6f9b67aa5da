' Stand-in for the maker's POSPrintReceiptModule library (receipt, bill, queue, coupon and journal printing
' on the receipt printers), rebuilt from its callers in src/.
' PLAIN STAND-IN: nothing is printed. Each call returns what lets its caller go on and appends one line
' naming the call and its key values to the stand-in log (see StandInLog at the end of this file).

Namespace POSPrintReceiptModule

    ''' <summary>The receipt printer service the project keeps in ClassGlobalVariable.clsPrintReceipt.</summary>
    Public Class POSReceipt

        Private ReadOnly _dbUtil As POSMySQL.POSControl.CDBUtil
        Private ReadOnly _conn As MySqlConnection

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection)
            _dbUtil = dbUtil
            _conn = conn
        End Sub

        Public Sub PrintTransactionRceipt(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal noOfCopy As Integer,
                                          ByVal payResult As POSTypeClass.Data_PaymentResult, ByVal tableNo As String,
                                          ByVal noCustomer As Integer, ByVal saleDate As Date, ByVal printProductNameLangID As Integer,
                                          ByVal printerNameForCopy() As String, ByVal transDetailForPrint As POSTypeClass.Data_TransactionDetail)
            StandInLog.Write("POSReceipt.PrintTransactionRceipt", StandInLog.Fields(transDetail, "TransactionID", "ComputerID"),
                             "NoOfCopy=" & noOfCopy, "TableNo=" & tableNo, StandInLog.Fields(payResult, "szReceiptNo"),
                             "CopyPrinters=" & If(printerNameForCopy Is Nothing, "", String.Join(",", printerNameForCopy)))
        End Sub

        Public Sub PrintBillDetail(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal noOfCopy As Integer, ByVal tableNo As String,
                                   ByVal noCustomer As Integer, ByVal noPrintBillDetail As Integer, ByVal staffCode As String,
                                   ByVal staffFirstName As String, ByVal saleDate As Date, ByVal printProductNameLangID As Integer)
            StandInLog.Write("POSReceipt.PrintBillDetail", StandInLog.Fields(transDetail, "TransactionID", "ComputerID"),
                             "TableNo=" & tableNo, "NoPrintBillDetail=" & noPrintBillDetail, "StaffCode=" & staffCode)
        End Sub

        ''' <summary>Stand-in: builds no list; printBillDetailList is left as the caller gave it.</summary>
        Public Sub RetreivePrintBillDetailList(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal noOfCopy As Integer, ByVal tableNo As String,
                                               ByVal noCustomer As Integer, ByVal noPrintBillDetail As Integer, ByVal staffCode As String,
                                               ByVal staffFirstName As String, ByVal saleDate As Date, ByVal printProductNameLangID As Integer,
                                               ByRef printBillDetailList As List(Of POSTypeClass.PrintReceiptOrder_Data))
            StandInLog.Write("POSReceipt.RetreivePrintBillDetailList", StandInLog.Fields(transDetail, "TransactionID", "ComputerID"),
                             "TableNo=" & tableNo, "NoPrintBillDetail=" & noPrintBillDetail)
        End Sub

        Public Sub PrintCancelBillDetail(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal noOfCopy As Integer, ByVal tableNo As String,
                                         ByVal noCustomer As Integer, ByVal noPrintBillDetail As Integer, ByVal staffAuthorize As POSTypeClass.Data_POSAuthorize,
                                         ByVal saleDate As Date, ByVal printProductNameLangID As Integer)
            StandInLog.Write("POSReceipt.PrintCancelBillDetail", StandInLog.Fields(transDetail, "TransactionID", "ComputerID"),
                             "TableNo=" & tableNo, StandInLog.Fields(staffAuthorize, "AuthorizeStaffID"))
        End Sub

        Public Sub PrintTransactionReferenceNo(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal noOfPrint As Integer, ByVal isPrint As Boolean)
            StandInLog.Write("POSReceipt.PrintTransactionReferenceNo", "TransactionID=" & transactionID, "ComputerID=" & computerID, "NoOfPrint=" & noOfPrint)
        End Sub

        Public Sub PrintQueueCustomerRceipt(ByVal queueID As Integer, ByVal shopID As Integer, ByVal noOfPrint As Integer, ByVal isPrint As Boolean)
            StandInLog.Write("POSReceipt.PrintQueueCustomerRceipt", "QueueID=" & queueID, "ShopID=" & shopID, "NoOfPrint=" & noOfPrint)
        End Sub

        Public Sub PrintDepositProductList(ByVal depositProductList As List(Of POSTypeClass.Data_DepositProductDetailByDate))
            StandInLog.Write("POSReceipt.PrintDepositProductList", "Rows=" & If(depositProductList Is Nothing, 0, depositProductList.Count))
        End Sub

        Public Sub PrintCRMActivateMemberPrinter(ByVal crmActivateMember As POSTypeClass.CRMActivateMember_Data)
            StandInLog.Write("POSReceipt.PrintCRMActivateMemberPrinter", StandInLog.Fields(crmActivateMember))
        End Sub

        Public Sub PrintCouponBarCodeToPrinter(ByVal headerList As List(Of String), ByVal couponNoForBarCode As String, ByVal footerList As List(Of String))
            StandInLog.Write("POSReceipt.PrintCouponBarCodeToPrinter", "CouponNo=" & couponNoForBarCode)
        End Sub

        ''' <summary>Stand-in: prints nothing, returns True and leaves resultText as the caller gave it.</summary>
        Public Function PrintDataListToReceiptPrinter(ByVal printerName As String, ByVal isOPOS As Boolean,
                                                      ByVal printDataList As List(Of POSTypeClass.PrintDataListToPrinter_Data),
                                                      ByVal paperWidth As Integer, ByRef resultText As String) As Boolean
            StandInLog.Write("POSReceipt.PrintDataListToReceiptPrinter", "Printer=" & printerName, "IsOPOS=" & isOPOS,
                             "Rows=" & If(printDataList Is Nothing, 0, printDataList.Count), "PaperWidth=" & paperWidth)
            Return True
        End Function

        Public Sub ReCreateEJournalFromReceipt(ByVal transactionID As Integer, ByVal computerID As Integer, ByVal receiptHeader As String,
                                               ByVal saleMode As Integer, ByVal noOfCopy As Integer, ByVal printProductNameLangID As Integer)
            StandInLog.Write("POSReceipt.ReCreateEJournalFromReceipt", "TransactionID=" & transactionID, "ComputerID=" & computerID,
                             "Receipt=" & receiptHeader, "SaleMode=" & saleMode)
        End Sub

    End Class

End Namespace

''' <summary>
''' The one log shared by every plain stand-in in stubs/: each call appends a single line
''' "time, call, key values" to the file named by the environment variable POS_STANDIN_LOG
''' (default: pos-standin.log in the temporary folder), so a run shows which stand-ins it reached.
''' </summary>
Friend Module StandInLog

    Private ReadOnly _lock As New Object

    Friend ReadOnly Property LogFilePath As String
        Get
            Dim configured As String = Environment.GetEnvironmentVariable("POS_STANDIN_LOG")
            If String.IsNullOrEmpty(configured) Then
                Return System.IO.Path.Combine(System.IO.Path.GetTempPath(), "pos-standin.log")
            End If
            Return configured
        End Get
    End Property

    Friend Sub Write(ByVal callName As String, ByVal ParamArray keyValues() As String)
        Dim parts As New List(Of String)
        If keyValues IsNot Nothing Then
            For Each kv As String In keyValues
                If Not String.IsNullOrEmpty(kv) Then parts.Add(kv)
            Next
        End If
        Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & vbTab & callName & vbTab & String.Join(", ", parts)
        SyncLock _lock
            System.IO.File.AppendAllText(LogFilePath, line & Environment.NewLine)
        End SyncLock
    End Sub

    ''' <summary>
    ''' "Name=value" for the named public fields or properties of a data object that exist on it
    ''' (all of its public fields when no name is given); "" for Nothing.
    ''' </summary>
    Friend Function Fields(ByVal data As Object, ByVal ParamArray names() As String) As String
        If data Is Nothing Then Return ""
        Dim t As Type = data.GetType()
        Dim result As New List(Of String)
        If names Is Nothing OrElse names.Length = 0 Then
            For Each f As System.Reflection.FieldInfo In t.GetFields()
                result.Add(f.Name & "=" & Convert.ToString(f.GetValue(data)))
            Next
        Else
            For Each n As String In names
                Dim f As System.Reflection.FieldInfo = t.GetField(n)
                If f IsNot Nothing Then
                    result.Add(n & "=" & Convert.ToString(f.GetValue(data)))
                Else
                    Dim p As System.Reflection.PropertyInfo = t.GetProperty(n)
                    If p IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 Then result.Add(n & "=" & Convert.ToString(p.GetValue(data, Nothing)))
                End If
            Next
        End If
        Return String.Join(", ", result)
    End Function

End Module
