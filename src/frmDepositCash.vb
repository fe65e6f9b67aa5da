Imports POSTypeClass
Imports FrontUtil
Imports POSAuthorizeAndMessageModule
Imports clsAdjustFormAndControl

''' <summary>
''' Asks the staff for the cash amount to deposit when the cash held from sales must be deposited
''' (limit passed, set time reached, session close or forced close). The caller reads ClickCancel
''' and DepositAmount after the dialog closes.
''' </summary>
Friend Class frmDepositCash

    ''' <summary>
    ''' Base size before AdjustSizeByScreenResolution scales it in the constructor.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 549
    Private Const FORM_HEIGHT As Integer = 370

    Private clsVariable As ClassGlobalVariable
    Private _depositLimitAmount As Decimal
    Private _currentCashSaleAmount As Decimal
    Private _depositDate As DateTime
    Private _updateSkipTime As Boolean
    Private _depositFor As DepositCashFor
    ' The session and computer the deposit is for: the current ones, or the earlier session's for
    ' a forced close. The skip count of Cancel is kept for this computer.
    Private _sessionID As Integer
    Private _computerID As Integer

#Region "property"

    Private _clickCancel As Boolean = True
    ''' <summary>
    ''' True unless the dialog was closed with OK and a valid amount.
    ''' </summary>
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property

    Private _depositAmount As Decimal
    ''' <summary>
    ''' The amount confirmed with OK; 0 after Cancel. Never more than the cash sale amount shown.
    ''' </summary>
    Public ReadOnly Property DepositAmount() As Decimal
        Get
            Return _depositAmount
        End Get
    End Property

#End Region

#Region "Constructor"

    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal depositLimitAmount As Decimal, ByVal currentCashSaleAmount As Decimal,
                   ByVal depositDate As DateTime, ByVal updateSkipTime As Boolean, ByVal depositFor As DepositCashFor,
                   ByVal sessionID As Integer, ByVal computerID As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobal
        _depositLimitAmount = depositLimitAmount
        _currentCashSaleAmount = currentCashSaleAmount
        _depositDate = depositDate
        _updateSkipTime = updateSkipTime
        _depositFor = depositFor
        _sessionID = sessionID
        _computerID = computerID

        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustForm.AdjustControlByScreenResolution(Me)
    End Sub

#End Region

#Region "Form event"

    Private Sub frmDepositCash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtDepositDate.Text = Format(_depositDate, clsUtilData.StringFormat_Date)
        txtCashSaleAmount.Text = Format(_currentCashSaleAmount, clsUtilData.StringFormat_Price)
        txtDepositLimit.Text = Format(_depositLimitAmount, clsUtilData.StringFormat_Price)
        ' The amount starts at all the cash held. A forced close deposits all of it, so the amount
        ' cannot be changed then.
        txtDepositAmount.Text = Format(_currentCashSaleAmount, clsUtilData.StringFormat_Price)
        If _depositFor = DepositCashFor.force_to_close Then
            txtDepositAmount.ReadOnly = True
        End If
        txtDepositAmount.Select()
        txtDepositAmount.SelectAll()
    End Sub

    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        Dim amount As Decimal

        ' Text that is not a number, a zero or negative amount, or more than the cash held keeps the
        ' dialog open with a message.
        If IsNumeric(txtDepositAmount.Text) = False Then
            POSFrontAuthorizeAndMessage.MessageDialog("กรุณาใส่จำนวนเงินที่นำฝากเป็นตัวเลข", "Invalid Data", MessageBoxIcon.Exclamation)
            txtDepositAmount.Select()
            Exit Sub
        End If
        amount = CDec(txtDepositAmount.Text)
        If amount <= 0 Then
            POSFrontAuthorizeAndMessage.MessageDialog("จำนวนเงินที่นำฝากต้องมากกว่า 0", "Invalid Data", MessageBoxIcon.Exclamation)
            txtDepositAmount.Select()
            Exit Sub
        End If
        If amount > _currentCashSaleAmount Then
            POSFrontAuthorizeAndMessage.MessageDialog("จำนวนเงินที่นำฝากต้องไม่มากกว่ายอดเงินสดจากการขาย " & Format(_currentCashSaleAmount, clsUtilData.StringFormat_Price), "Invalid Data", MessageBoxIcon.Exclamation)
            txtDepositAmount.Select()
            Exit Sub
        End If

        _depositAmount = amount
        _clickCancel = False
        Me.Close()
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _depositAmount = 0
        _clickCancel = True
        ' A skipped deposit is counted for the computer when the caller asks for it.
        If _updateSkipTime = True Then
            Dim skipNumber As Integer
            skipNumber = DepositCashSQL.GetSkipDepositTime(clsVariable.POSDBUtil, clsVariable.POSConn, _computerID)
            DepositCashSQL.UpdateSkipDepositTime(clsVariable.POSDBUtil, clsVariable.POSConn, _computerID, skipNumber + 1)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only digits, one decimal point and Backspace reach the box. Enter moves focus to OK rather
    ''' than confirming.
    ''' </summary>
    Private Sub txtDepositAmount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDepositAmount.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter) : xcmdOk.Select()
            Case Chr(Keys.D0) To Chr(Keys.D9), Chr(Keys.Back)
            Case "."c
                If InStr(txtDepositAmount.Text, ".") > 0 Then e.Handled = True
            Case Else : e.Handled = True
        End Select
    End Sub

#End Region

End Class
