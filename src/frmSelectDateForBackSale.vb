' A dialog for choosing an earlier sale date that has at least one receipt. It returns that date
' and the date's last-transaction data to the caller. The caller builds it with the shared
' global-variable object, shows it, and then reads ClickCancel. ClickCancel stays True unless OK
' passes both date checks. The picker opens on the day before POSCurrentDate.
Imports FrontUtil.POSLanguageFunction
Imports FrontUtil.clsUtilData
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports pRoMiSeUtil.pRoMiSeUtil

Friend Class frmSelectDateForBackSale

    ''' <summary>
    ''' Filled only when OK succeeds; otherwise it keeps whatever it held before.
    ''' </summary>
    Private _dtLastTransaction As DataTable
    Private _selectSaleDate As Date
    ''' <summary>
    ''' Set True on load, so any way of closing other than a successful OK counts as a cancel.
    ''' </summary>
    Private _clickCancel As Boolean

    Private Const FORM_WIDTH As Integer = 442
    Private Const FORM_HEIGHT As Integer = 285

    Private clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' Callers should check this before reading SelectSaleDate or LastTransactionOfSelectDate.
    ''' </summary>
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property

    Public ReadOnly Property LastTransactionOfSelectDate() As DataTable
        Get
            Return _dtLastTransaction
        End Get
    End Property

    Public ReadOnly Property SelectSaleDate() As Date
        Get
            Return _selectSaleDate
        End Get
    End Property

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call SetTextInControl()

        Dim formSize As Size = New Size(FORM_WIDTH, FORM_HEIGHT)
        clsVariable = clsGlobalVariable
        ' Scales the base 442x285 size to the screen before the controls are adjusted.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(formSize)
        Call clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)

    End Sub

    Private Sub frmSelectDateForBackSale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        _clickCancel = True
        dtpSelectSaleDate.Value = POSCurrentDate.AddDays(-1)

    End Sub

    Private Sub SetTextInControl()

        lblHeader.Text = GetLanguageText(64, 5, "Select Date For Back Sale Receipt")
        xcmdSelectDate.Text = GetLanguageText(64, 6, "Ok")
        xcmdCancel.Text = GetLanguageText(64, 1, "Cancel")

        Me.Text = GetLanguageText(64, 5, "Select Date For Back Sale Receipt")

    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click

        _clickCancel = True
        Close()


    End Sub

    Private Sub xcmdSelectDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSelectDate.Click

        Dim dtLastTransaction As DataTable

        ' The picked value must be strictly earlier than POSCurrentDate.
        If dtpSelectSaleDate.Value >= POSCurrentDate Then
            Call MessageDialog(GetLanguageText(64, 7, "Selecte date must be before current sale date."), GetLanguageText(3, 5, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Looks up the date's transactions by shop and by the date formatted for MySQL.
        dtLastTransaction = POSTransactionSQL.GetLastTransactionOfSaleDate(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, FormatDateForMySQL(dtpSelectSaleDate.Value))

        ' No rows means no receipt on that date, so the form stays open for another choice.
        If dtLastTransaction.Rows.Count = 0 Then
            Call MessageDialog(GetLanguageText(64, 8, "Can not select this date because there is no sale in this date. Program allows to select the date that has at least 1 receipt."), GetLanguageText(3, 5, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        _dtLastTransaction = dtLastTransaction
        _selectSaleDate = dtpSelectSaleDate.Value
        ' Cleared only after both checks pass and the results are stored.
        _clickCancel = False

        Close()

    End Sub

End Class
