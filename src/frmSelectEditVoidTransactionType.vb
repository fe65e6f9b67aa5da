''' <summary>
''' Dialog that asks which way to edit a voided receipt: edit from the void transaction, create a
''' new back-sale receipt, or cancel. The constructor sets the localized texts, keeps the global
''' variable object and scales the form and its controls to the screen resolution. Load presets the
''' choice to Cancel, and each button then overwrites it and closes the form. SelectEditOption
''' exposes that stored choice, which stays readable after the form has closed.
''' </summary>
Friend Class frmSelectEditVoidTransactionType

    Inherits System.Windows.Forms.Form
#Region " Variable Declaration "
    Public Enum EditCloneReceipt_Option
        EditFromVoidTransaction
        NewBackSaleReceipt
        Cancel
    End Enum

    ''' <summary>
    ''' Holds EditFromVoidTransaction, the enum's first member, until Load sets Cancel, so a read
    ''' before the form loads returns that value.
    ''' </summary>
    Private _selectEditOption As EditCloneReceipt_Option
    Private clsVariable As ClassGlobalVariable
#End Region
#Region " Constant Variable Declaration "
    Const FORM_WIDTH As Integer = 370
    Const FORM_HEIGHT As Integer = 372
#End Region

#Region " Properties Declaration "
    Public ReadOnly Property SelectEditOption() As EditCloneReceipt_Option
        Get
            Return _selectEditOption
        End Get
    End Property
#End Region

#Region " Construct The Form "
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Call SetTextInControl()

        ' 370 by 372 is the layout size, which the helper scales to the current screen before it
        ' becomes the form size.
        Dim frmSize As New Size(FORM_WIDTH, FORM_HEIGHT)
        clsVariable = clsGlobalVariable
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(frmSize)

        'Adjust control in Original Form by current screen resolution
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)

    End Sub
#End Region

#Region " Button Click Event "
    Private Sub xcmdEditFromVoidTransaction_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdEditFromVoidTransaction.Click
        _selectEditOption = EditCloneReceipt_Option.EditFromVoidTransaction
        ' The choice is stored before Close so it is already set when the form's closing runs.
        Me.Close()
    End Sub

    Private Sub xcmdCreateNewBackSaleReceipt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdCreateNewBackSaleReceipt.Click
        _selectEditOption = EditCloneReceipt_Option.NewBackSaleReceipt
        Me.Close()
    End Sub

    Private Sub xcmdCancel_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _selectEditOption = EditCloneReceipt_Option.Cancel
        Me.Close()
    End Sub
#End Region

#Region " Form Event "
    Private Sub frmSelectEditVoidTransactionType_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Closing the form any way other than the two action buttons, such as the title-bar close
        ' box, leaves this Cancel as the reported choice.
        _selectEditOption = EditCloneReceipt_Option.Cancel
    End Sub
#End Region

    Private Sub SetTextInControl()
        xcmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(LanguageForm.frmSelectEditVoidTransactionType, 1, "Cancel")
        xcmdCreateNewBackSaleReceipt.Text = FrontUtil.POSLanguageFunction.GetLanguageText(LanguageForm.frmSelectEditVoidTransactionType, 2, "Create New Back Sale Receipt")
        xcmdEditFromVoidTransaction.Text = FrontUtil.POSLanguageFunction.GetLanguageText(LanguageForm.frmSelectEditVoidTransactionType, 3, "Edit From Void Transaction")
        ' Index 4 serves both the header and the window title, so they always show the same text.
        lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(LanguageForm.frmSelectEditVoidTransactionType, 4, "Select Edit Receipt Type")
        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(LanguageForm.frmSelectEditVoidTransactionType, 4, "Select Edit Receipt Type")
    End Sub

End Class
