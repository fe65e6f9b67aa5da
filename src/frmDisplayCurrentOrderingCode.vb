' Shows the current QR ordering codes as rows of table name and ordering code in a grid. The
' constructor keeps the shared global variables, sets localized texts, then scales the form and
' its controls to the screen. On Load the list is fetched through ManageOrderFromWebAPIModule with
' its flag set to True and written into the grid. Cancel closes the form.
Imports POSTypeClass

Class frmDisplayCurrentOrderingCode
    ''' <summary>
    ''' Set once in the constructor and passed to the list call on every refresh.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable

    '=== For resize form ====================================================================
    Const FORM_WIDTH As Integer = 640
    ''' <summary>
    ''' Design-time base size, scaled by screen resolution in the constructor.
    ''' </summary>
    Const FORM_HEIGHT As Integer = 574
    '========================================================================================

    Const POSITION_FROM_TABLENAME As Integer = 1
    Const POSITION_FROM_CURRENTORDERINGCODE As Integer = 2

    ''' <summary>
    ''' Replaced as a whole on each refresh rather than merged.
    ''' </summary>
    Dim currentOrderingCodeList As List(Of Data_WebAPI_OrderinCodeForQROrdering)

    Public Sub New(ByVal clsGlobal As ClassGlobalVariable)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobal

        SetControlPropertyInForm()

        ' Texts are set first, then the form is sized from the 640 by 574 base, then its controls
        ' are adjusted.
        Dim clsSize As New Size(FORM_WIDTH, FORM_HEIGHT)
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(clsSize)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
    End Sub

    Private Sub InsertRequestDataIntoTableListview(ByVal tableName As String, ByVal orderingCode As String)
        ' Each row gets three cells in grid column order: an empty first cell, the table name,
        ' then the ordering code.
        Dim row As XPTable.Models.Row = New XPTable.Models.Row
        Me.xptRequestOrderingCode.TableModel.Rows.Add(row)

        row.Cells.Add(New XPTable.Models.Cell(""))
        row.Cells.Add(New XPTable.Models.Cell(tableName))
        row.Cells.Add(New XPTable.Models.Cell(orderingCode))
    End Sub

    Private Sub RefreshCurrentOrderingCodeForQROrdering()
        ' Rows are cleared before refilling so that a repeated refresh does not duplicate entries.
        ' An empty list leaves the grid empty.
        currentOrderingCodeList = ManageOrderFromWebAPIModule.ListRequestOrCurrentOrderingCodeForQROrdering(clsVariable, True)

        '--- Clear XPTableControls ------------------------------
        xptRequestOrderingCode.TableModel.Rows.Clear()

        For i As Integer = 0 To currentOrderingCodeList.Count - 1
            Dim clsCurrentOrderingCode As Data_WebAPI_OrderinCodeForQROrdering = currentOrderingCodeList(i)

            Call InsertRequestDataIntoTableListview(clsCurrentOrderingCode.szTableName, clsCurrentOrderingCode.szOrderingCode)
        Next
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        Me.Close()
    End Sub

    Private Sub frmDisplayCurrentOrderingCode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Data is loaded on Load, after the constructor has finished sizing the form.
        RefreshCurrentOrderingCodeForQROrdering()
    End Sub

#Region "SetControlPropertyInForm"
    Private Sub SetControlPropertyInForm()
        SetTextInControl()
        SetFontInControl()
    End Sub

    Private Sub SetFontInControl()
    End Sub

    Private Sub SetTextInControl()
        ' Each text is looked up by two numeric keys, with the given string as its fallback.
        Me.xcmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(81, 5, "Cancel")

        Me.txtColTableName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(81, 1, "Table Name")
        Me.txtColOrderingCode.Text = FrontUtil.POSLanguageFunction.GetLanguageText(81, 9, "Order Reference")

        Me.lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(81, 10, "Current Order Reference")
        ' The window title uses the same keys as the header label.
        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(81, 10, "Currnet Order Reference")
    End Sub
#End Region

End Class
