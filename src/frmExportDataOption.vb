' Modal dialog that lets the user choose among export actions when more than one is enabled. The
' constructor stores the global variable, sets localized captions, scales the form and its
' controls to the screen resolution, and keeps the action array. The usage stock button runs the
' Comanche export and closes. The sale-to-text-file button runs whichever Airport or AOT action
' the array holds, delegating to the module subs.
Imports System.Windows.Forms
Imports ExtendedDotNET.Controls
Imports clsAdjustFormAndControl
Imports FrontUtil

Class frmExportDataOption
    ''' <summary>
    ''' Assigned last in the constructor and read only by the sale-to-text-file handler.
    ''' </summary>
    Private _exportDataFunction As ExportDataToTextFileModule.ExportDataTo()

#Region "Variable"
    ''' <summary>
    ''' Design size handed to AdjustForm, which scales it to the current screen resolution.
    ''' </summary>
    Const FORM_WIDTH As Integer = 411
    Const FORM_HEIGHT As Integer = 294
    Private clsVariable As ClassGlobalVariable

#End Region

#Region "Constructor"
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal canExportFunction As ExportDataToTextFileModule.ExportDataTo())

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobal
        SetTextInControl()

        Dim adjustFormSize As Size = New Size(FORM_WIDTH, FORM_HEIGHT)
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(adjustFormSize)
        AdjustForm.AdjustControlByScreenResolution(Me)

        _exportDataFunction = canExportFunction
    End Sub
#End Region

#Region "Event handle"
    Private Sub xcmdExportUsageStock_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdExportUsageStock.Click
        ' Same Comanche manual export that the module runs on its single-action path, followed by
        ' closing the dialog.
        POSLinkToComanche.POSLinkToComanche.PMSComanche_ManualExportUsageStock(clsVariable.POSDBUtil, clsVariable.POSConn)
        Me.Close()
    End Sub


    Private Sub xcmdExportTextFileToAirport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdExportTextFileToAirport.Click

        Dim index As Integer
        ' Comanche entries match no case and are skipped; since the module adds Airport or AOT but
        ' not both, exactly one of those subs runs.
        For index = 0 To _exportDataFunction.Length - 1
            Select Case _exportDataFunction(index)
                Case ExportDataToTextFileModule.ExportDataTo.Airport_ExportToTextFile
                    ExportDataToTextFileModule.Airport_ExportSaleDataToTextFile(clsVariable)
                Case ExportDataToTextFileModule.ExportDataTo.AOT_SetShopAndComputerConfig
                    ExportDataToTextFileModule.AOT_SetShopAndConfigSetting(clsVariable)
            End Select
        Next
    End Sub

    Private Sub xcmdCancel_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        Me.Close()
    End Sub
#End Region

#Region "Form Event"
    Private Sub frmExportDataOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


#End Region

#Region "Other"
    Private Sub SetTextInControl()
        ' Key 75,1 supplies both the header label and the window title.
        Me.lblHeader.Text = POSLanguageFunction.GetLanguageText(75, 1, "กรุณาเลือกการ Export ข้อมูล")
        Me.xcmdExportUsageStock.Text = POSLanguageFunction.GetLanguageText(75, 2, "Usage Stock")
        Me.xcmdExportTextFileToAirport.Text = POSLanguageFunction.GetLanguageText(75, 3, "Sale To Text File")
        Me.xcmdCancel.Text = POSLanguageFunction.GetLanguageText(75, 4, "ยกเลิก")
        Me.Text = POSLanguageFunction.GetLanguageText(75, 1, "กรุณาเลือกการ Export ข้อมูล")
    End Sub
#End Region

End Class
