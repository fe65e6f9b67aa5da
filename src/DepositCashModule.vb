' Tracks cash taken in from sales and asks for a cash deposit through a modal form when the tally
' passes a limit, a scheduled time arrives or a session is force-closed.
' UpdateCashAmountWhenFinishPayment adds to a running total in clsUtilData.POSDepositCashSetting.
' CheckCashAmountAndDepositCash reads that total to decide on the prompt, then moves the deposited
' sum into the deposit total. DepositCashSQL keeps one skip-count row per computer in
' DepositSkipTransaction.
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms
Imports POSTypeClass
Imports clsAdjustFormAndControl
Imports pRoMiSeUtil
Imports pRoMiSeIDAndCode
Imports pRoMiSeProgramProperty
Imports FrontCenterObjectLib
Imports FrontUtil
Imports POSMySQL.POSControl

Module DepositCashModule

    ''' <summary>
    ''' Returns False only when the deposit dialog was shown and cancelled; every other path returns
    ''' True, including when the feature is off.
    ''' </summary>
    Friend Function CheckCashAmountAndDepositCash(clsVariable As ClassGlobalVariable, ByVal updateSkipTime As Boolean, ByVal isDepositFor As DepositCashFor, ByVal depositDate As DateTime) As Boolean
        Dim isCheck As Boolean
        If clsUtilData.POSDepositCashSetting.HasDepositCashFeature = False Then
            Return True
        End If
        If clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount = Nothing Then
            Return True
        End If
        Select Case isDepositFor
            ' Timed and force-close deposits always show the dialog. Otherwise the sale amount
            ' must strictly exceed DepositAmount: with a limit of 5000, a total of 5000 shows
            ' nothing, while 6200 shows the dialog.
            Case DepositCashFor.time_is_reached, DepositCashFor.force_to_close
                isCheck = True
            Case Else
                If clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount > clsUtilData.POSDepositCashSetting.DepositAmount Then
                    isCheck = True
                Else
                    isCheck = False
                End If
        End Select
        If isCheck Then
            Dim sessionIDDeposit As Integer
            Dim computerIDDeposit As Integer
            ' A force-close deposit is booked against the session that
            ' GetSessionIDForYesterdaySession finds for depositDate, returned through ByRef
            ' arguments, instead of the current session and computer.
            If isDepositFor = DepositCashFor.force_to_close Then
                clsVariable.clsManageSession.GetSessionIDForYesterdaySession(clsUtilData.POSShopID, depositDate, sessionIDDeposit, computerIDDeposit)
            Else
                sessionIDDeposit = clsUtilData.POSCurrentSessionID
                computerIDDeposit = clsUtilData.POSComputerID
            End If
            Using frmDepositCash As New frmDepositCash(clsVariable, clsUtilData.POSDepositCashSetting.DepositAmount, clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount, depositDate, updateSkipTime, isDepositFor, sessionIDDeposit, computerIDDeposit)
                frmDepositCash.ShowDialog()
                If frmDepositCash.ClickCancel = False Then
                    ' Force-close zeroes both running totals. Otherwise the entered amount moves
                    ' from sale to deposit, so 6200 with 5000 deposited leaves 1200 and adds 5000
                    ' to CurrentDepositAmount.
                    If isDepositFor = DepositCashFor.force_to_close Then
                        clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount = CDec(0)
                        clsUtilData.POSDepositCashSetting.CurrentDepositAmount = CDec(0)
                    Else
                        clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount -= frmDepositCash.DepositAmount
                        clsUtilData.POSDepositCashSetting.CurrentDepositAmount += frmDepositCash.DepositAmount
                    End If
                Else
                    Return False
                End If
            End Using
        End If
        Return True
    End Function

    Friend Sub UpdateCashAmountWhenFinishPayment(clsVariable As ClassGlobalVariable, paymentList As List(Of POSTypeClass.PaymentDetail_Data))

        If clsUtilData.POSDepositCashSetting.HasDepositCashFeature = False Then
            Return
        End If

        ' Only payment lines with PayTypeID 1 add their PayPrice to the running total.
        For Each pay As POSTypeClass.PaymentDetail_Data In paymentList
            If pay.PayTypeID = 1 Then
                clsUtilData.POSDepositCashSetting.CurrentCashSaleAmount += pay.PayPrice
            End If
        Next

    End Sub

End Module

Public Class DepositCashSQL

    ''' <summary>
    ''' A computer with no row reads as zero skips; only the first row's SkipNumber is used.
    ''' </summary>
    Public Shared Function GetSkipDepositTime(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal computerID As Integer) As Integer
        Dim str As String = "Select * From DepositSkipTransaction Where ComputerID = " & computerID
        Dim dt As DataTable = dbUtil.List(str, objCnn)
        If dt.Rows.Count = 0 Then
            Return 0
        Else
            Return CInt(dt.Rows(0)("SkipNumber"))
        End If
    End Function

    Public Shared Function UpdateSkipDepositTime(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal computerID As Integer, ByVal skipNumber As Integer) As Integer
        ' Deleting before inserting leaves a single row per computer, replacing any earlier count.
        Dim str As String = "Delete From DepositSkipTransaction Where ComputerID = " & computerID
        dbUtil.sqlExecute(str, objCnn)
        str = "Insert INTO DepositSkipTransaction(ComputerID, SkipNumber) VALUES(" & computerID & ", " & skipNumber & ") "
        dbUtil.sqlExecute(str, objCnn)
    End Function

End Class
