' Shows one order item with its source and destination tables, lets the user pick a quantity
' between 0 and the item's total, and exposes the choice through MoveOrderAmount. The constructor
' stores the mode flag, sets captions and layout, scales the form to the screen and records the
' total as the upper limit. Load fills both amount boxes with that total. The step buttons and the
' OK handler keep the value within range, while Cancel and non-numeric input leave 0.
Imports clsAdjustFormAndControl
Imports FrontUtil
Friend Class frmMoveOrderAmount

    Private _moveAmount As Decimal
    Private _maxAmount As Decimal
    Private _isForChangeProduct As Boolean

    Public ReadOnly Property MoveOrderAmount() As Decimal
        Get
            Return _moveAmount
        End Get
    End Property

    Dim clsVariable As ClassGlobalVariable

    Private Const FORM_WIDTH As Integer = 549
    Private Const FORM_HEIGHT As Integer = 409

    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal productName As String, ByVal moveFromTable As String, _
                              ByVal moveToTable As String, ByVal totalAmount As Decimal, ByVal isForChangeProduct As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        clsVariable = clsGlobal

        ' Must be stored before SetControlPropertyInForm, which reads it to choose the amount
        ' caption and the layout.
        _isForChangeProduct = isForChangeProduct

        SetControlPropertyInForm()

        ' Runs after the layout shift, so the scaling applies to positions that have already been
        ' moved.
        Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        Call AdjustForm.AdjustControlByScreenResolution(Me)

        ' Load formats this value, so it must be set before the form is shown.
        _maxAmount = totalAmount
        txtProductName.Text = productName
        txtMoveFromTable.Text = moveFromTable
        txtMoveToTable.Text = moveToTable
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        ' 0 is the result for no move, the same as invalid input on OK.
        _moveAmount = 0
        Me.Close()
    End Sub

    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        ' Example: with a maximum of 5, typing 8 yields 5, and empty or non-numeric text yields 0.
        If IsNumeric(txtMoveAmount.Text) Then

            _moveAmount = CDec(txtMoveAmount.Text)
            If _moveAmount > _maxAmount Then
                _moveAmount = _maxAmount
            End If
        Else
            _moveAmount = 0
        End If

        Me.Close()
    End Sub

    Private Sub xcmdIncreaseAmount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdIncreaseAmount.Click
        Dim moveAmount As Decimal

        ' Example: "3" with a maximum of 5 gives 4, and "4.5" gives 5.5, which is capped to 5.
        ' Unparseable text resets to the maximum.
        If IsNumeric(txtMoveAmount.Text) Then
            moveAmount = CDec(txtMoveAmount.Text)
            moveAmount += 1

            If moveAmount >= _maxAmount Then moveAmount = _maxAmount
        Else
            moveAmount = _maxAmount
        End If

        txtMoveAmount.Text = Format(moveAmount, clsUtilData.StringFormat_Amount)
    End Sub

    Private Sub xcmdDecreaseAmount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdDecreaseAmount.Click
        Dim moveAmount As Decimal

        ' Example: "0.5" gives -0.5, which is floored to 0. Unparseable text resets to the
        ' maximum, not to 0.
        If IsNumeric(txtMoveAmount.Text) Then
            moveAmount = CDec(txtMoveAmount.Text)
            moveAmount -= 1
            If moveAmount <= 0 Then moveAmount = 0
        Else
            moveAmount = _maxAmount
        End If

        txtMoveAmount.Text = Format(moveAmount, clsUtilData.StringFormat_Amount)
    End Sub

    Private Sub txtMoveAmount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMoveAmount.KeyPress
        ' Keys.D0 to Keys.D9 share their codes with the characters '0' to '9', so only digits,
        ' Backspace and one decimal point get through; a minus sign is blocked. Enter moves focus
        ' to OK rather than clicking it.
        Select Case e.KeyChar
            Case Chr(Keys.Enter) : xcmdOk.Select()
            Case Chr(Keys.D0) To Chr(Keys.D9), Chr(Keys.Back) ' ตัวเลข หรือ ปุ่ม <---
            Case "."c
                If InStr(sender.Text, ".") > 0 Then e.Handled = True
            Case Else : e.Handled = True
        End Select
    End Sub

    Private Sub frmMoveOrderAmount_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtTotalAmount.Text = Format(_maxAmount, clsUtilData.StringFormat_Amount)
        txtMoveAmount.Text = Format(_maxAmount, clsUtilData.StringFormat_Amount)
        txtMoveAmount.Select()

    End Sub

#Region " Set Control in Form "

    ''' <summary>
    ''' Captions are set before the layout change, and both run before the screen scaling in the
    ''' constructor.
    ''' </summary>
    Private Sub SetControlPropertyInForm()
        SetTextInControl()
        SetFontInControl()
        SetTextBoxPositionForChangeProduct()
    End Sub

    Private Sub SetFontInControl()

    End Sub

    Private Sub SetTextInControl()
        Me.Text = POSLanguageFunction.GetLanguageText(2, 1, "ย้ายจำนวน")
        lblProductName.Text = POSLanguageFunction.GetLanguageText(2, 2, "รายการสินค้า :")
        lblMoveFromTable.Text = POSLanguageFunction.GetLanguageText(2, 3, "จากโต๊ะ :")
        lblMoveToTable.Text = POSLanguageFunction.GetLanguageText(2, 4, "ไปยังโต๊ะ :")
        lblTotalAmount.Text = POSLanguageFunction.GetLanguageText(2, 5, "จำนวนตั้งต้น :")
        If _isForChangeProduct = False Then
            lblMoveAmount.Text = POSLanguageFunction.GetLanguageText(2, 6, "จำนวนที่ต้องการย้าย :")
        Else
            lblMoveAmount.Text = POSLanguageFunction.GetLanguageText(2, 26, "จำนวนที่ต้องการเปลี่ยน :")
        End If
        xcmdOk.Text = POSLanguageFunction.GetLanguageText(2, 7, "Ok")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(2, 8, "Cancel")
    End Sub

    Private Sub SetTextBoxPositionForChangeProduct()

        ' In change-product mode, the table rows are hidden and the total and amount rows move up
        ' into the freed space. The order of the assignments matters: each Top is read before it
        ' is overwritten, so the buttons take the amount box's old row and the amount box takes
        ' the total box's old row.
        If _isForChangeProduct = False Then Exit Sub

        xcmdIncreaseAmount.Top = txtMoveAmount.Top
        xcmdDecreaseAmount.Top = txtMoveAmount.Top
        txtMoveAmount.Top = txtTotalAmount.Top
        lblMoveAmount.Top = txtTotalAmount.Top
        txtTotalAmount.Top = txtMoveToTable.Top
        lblTotalAmount.Top = txtMoveToTable.Top

        txtMoveFromTable.Visible = False
        lblMoveFromTable.Visible = False

        txtMoveToTable.Visible = False
        lblMoveToTable.Visible = False

    End Sub

#End Region


End Class
