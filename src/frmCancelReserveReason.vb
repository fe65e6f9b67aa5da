' Dialog that collects a typed reason for cancelling a reservation and records whether the user
' confirmed or backed out. The constructor stores the shared settings object, sets the captions,
' then scales the form and its controls to the screen. After the form closes, the caller reads
' ClickCancel and CancelReason.
#Region "Import"
Imports POSTypeClass
Imports POSMySQL.clsMySQLBase
Imports POSMySQL.clsSaleMySQL
Imports POSOrderProcessSQL
Imports POSCashInOutModule.ClassCashInOut
Imports POSCashInOutModule.ClassCashInOutData
Imports System.Data.SqlClient
Imports POSSessionModule.clsSessionDataAccess
Imports POSFullTaxInvoice.ClassFullTax
Imports POSFullTaxInvoice.ClassFullTaxCollection
Imports POSCalculateGPOrderModule
Imports clsAdjustFormAndControl
#End Region

Partial Friend Class frmCancelReserveReason
    Inherits System.Windows.Forms.Form

#Region "Variable"
    ''' <summary>
    ''' This is set to True only by the Cancel button, so closing the window any other way leaves it
    ''' False, the same as pressing OK.
    ''' </summary>
    Private _clickCancel As Boolean
    Const FORM_WIDTH As Integer = 400
    Const FORM_HEIGHT As Integer = 272
    Dim clsVariable As ClassGlobalVariable
#End Region

#Region "Properties"
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property
    Public ReadOnly Property CancelReason() As String
        Get
            ' The text is trimmed, so a note of only spaces gives an empty reason.
            Return Trim(txtNote.Text)
        End Get
    End Property
#End Region

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobalVariable
        SetControlPropertyInForm()

        ' The fixed 400 by 272 base size is scaled for the current screen resolution before the
        ' controls are scaled.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))

        'Zoom size
        AdjustForm.AdjustControlByScreenResolution(Me)
    End Sub

#Region "Misc method"
    Private Sub SetControlPropertyInForm()

        SetTextInControl()

    End Sub

    ''' <summary>
    ''' These Thai captions replace any text set in the designer.
    ''' </summary>
    Private Sub SetTextInControl()
        lblHeader.Text = "กรุณาใส่เหตุผลที่ต้องยกเลิกการจองนี้"
        xcmdOk.Text = "ตกลง"
        xcmdCancel.Text = "ยกเลิก"

        Me.Text = "เหตุผลของการยกเลิก"

    End Sub
#End Region

#Region "Control event"

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _clickCancel = True
        Me.Close()
    End Sub

    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        _clickCancel = False
        Me.Close()
    End Sub

#End Region

End Class
