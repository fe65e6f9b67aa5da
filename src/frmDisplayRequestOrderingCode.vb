' Lists the tables waiting for a QR-ordering reference and lets staff issue a code for one of
' them. On load and on Refresh, the request list is fetched into requestOrderingCodeList and the
' table rows are rebuilt in that same order, so a row index always points to the matching list
' entry. The button in a row gets or creates the code for that table and shows it in a message. It
' then removes the request reference and reloads the list. A separate button opens the
' current-codes form as a modal dialog.
Imports POSTypeClass
Imports POSTypeClass.POSFrontTypeTransaction
Imports POSMainManageTransaction.ManageOrderFromWebAPIModule
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSDBSQLFront.POSManageTransaction
Imports FrontUtil

Friend Class frmDisplayRequestOrderingCode
    Private clsVariable As ClassGlobalVariable

    Private Const FORM_WIDTH As Integer = 690
    Private Const FORM_HEIGHT As Integer = 574

    'const for column number in table
    Private Const POSITION_FROM_TABLENAME As Integer = 1
    ''' <summary>
    ''' Cell positions within a row; position 0 is the blank number cell. These must match the order
    ''' in which InsertRequestDataIntoTableListview adds cells.
    ''' </summary>
    Private Const POSITION_FROM_REQUESTTIME As Integer = 2
    Private Const POSITION_FROM_GETORDERINGCODEBUTTON As Integer = 3

    ''' <summary>
    ''' Replaced on every refresh. Button clicks read it by row index, so it must stay in step with
    ''' the displayed rows.
    ''' </summary>
    Private requestOrderingCodeList As List(Of Data_WebAPI_OrderinCodeForQROrdering)

    Public Sub New(ByVal clsGlobal As ClassGlobalVariable)
        InitializeComponent()

        Me.clsVariable = clsGlobal 'Set Global clsVariable from outside to inside subclass.
        SetControlPropertyInForm()
        With Me
            Dim iFormSize As New Drawing.Size(FORM_WIDTH, FORM_HEIGHT)
            ' Scales the 690x574 design size to the current screen resolution, then adjusts the
            ' child controls to match.
            .Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(iFormSize)
            clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
        End With

    End Sub

#Region "Create orderingcode for request ordering table"


    ''' <summary>
    ''' Appends one row with four cells in column order: blank number, table name, request time and
    ''' the button caption.
    ''' </summary>
    Private Sub InsertRequestDataIntoTableListview(ByVal tableName As String, ByVal requestTime As String)
        Dim tablerow As New XPTable.Models.Row

        Me.xptRequestOrderingCode.TableModel.Rows.Add(tablerow)
        tablerow.Cells.Add(New XPTable.Models.Cell("")) 'insert number at table listview
        tablerow.Cells.Add(New XPTable.Models.Cell(tableName)) ' insert name table from the linked table 
        tablerow.Cells.Add(New XPTable.Models.Cell(requestTime)) ' insert time that customer call waiter
        tablerow.Cells.Add(New XPTable.Models.Cell(POSLanguageFunction.GetLanguageText(81, 8, "Get Ref."))) 'insert ordering code from web
    End Sub

    Private Sub RefreshRequestOrderingCodeForQROrdering()
        ' The list is fetched before the old rows are cleared, so the rows are rebuilt from the
        ' freshly cached list.
        requestOrderingCodeList = ListRequestOrCurrentOrderingCodeForQROrdering(clsVariable, False)

        Me.xptRequestOrderingCode.TableModel.Rows.Clear() 'Clear table listview before show information

        For index As Integer = 0 To requestOrderingCodeList.Count - 1
            Dim QRCode As Data_WebAPI_OrderinCodeForQROrdering = requestOrderingCodeList(index)
            Dim requestTimeString As String
            ' A request with no time set shows an empty cell instead of a formatted time.
            If QRCode.dRequestTime = Nothing Then
                requestTimeString = ""
            Else
                requestTimeString = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForDisplay(QRCode.dRequestTime, FrontUtil.clsUtilData.StringFormat_Time, FrontUtil.clsUtilData.CurrentCultureString)
            End If

            InsertRequestDataIntoTableListview(tableName:=QRCode.szTableName, requestTime:=requestTimeString) 'show table listview all call waiter from customer
        Next
    End Sub

    Private Sub xptRequestOrderingCode_CellButtonClicked(ByVal sender As System.Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptRequestOrderingCode.CellButtonClicked
        ' Only the button column acts; clicks in any other column are ignored.
        Select Case e.Column
            Case POSITION_FROM_GETORDERINGCODEBUTTON
                GetOrCreateOrderingCodeFromQROrder(e.Cell.Row.Index)
            Case Else

        End Select
    End Sub

    Private Sub GetOrCreateOrderingCodeFromQROrder(ByVal requestIndex As Integer)

        ' This works because the row index equals the list index; both come from the same refresh.
        Dim requestData As Data_WebAPI_OrderinCodeForQROrdering = requestOrderingCodeList(requestIndex)

        Dim code As String = GetOrCreateOrderingCodeForQROrder(clsVariable, requestData.iTableID)

        Dim codeMessage As String = POSLanguageFunction.GetLanguageText(81, 7, "Order Reference for") & " " & requestData.szTableName & " = " & code

        ' The code is shown before the request is removed, so staff see it even though the row
        ' disappears afterwards.
        MessageDialog(codeMessage, "", MessageBoxIcon.Information)

        'After get ordering code, delete request table from web server.
        OrderFromWebAPI_DeleteRequestReference(clsVariable.POSDBUtil, clsVariable.POSConn, requestData.iTableID)

        ' Reloading drops the handled request and realigns the rows with the cached list for the
        ' next click.
        RefreshRequestOrderingCodeForQROrdering()
    End Sub
#End Region

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        Me.Close()
    End Sub

    Private Sub xcmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdRefresh.Click
        RefreshRequestOrderingCodeForQROrdering()

    End Sub

    Private Sub frmDisplayRequestOrdering_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshRequestOrderingCodeForQROrdering()

    End Sub

    Private Sub SetControlPropertyInForm()
        SetTextInControl()
        SetFontInControl()
    End Sub

    ''' <summary>
    ''' Left empty; the controls keep their designer fonts.
    ''' </summary>
    Private Sub SetFontInControl()

    End Sub

    Private Sub SetTextInControl()
        txtColNo.Text = ""
        txtColTableName.Text = POSLanguageFunction.GetLanguageText(81, 1, "Table Name")
        txtColRequestTime.Text = POSLanguageFunction.GetLanguageText(81, 2, "Request Time")

        xcmdDisplayCurrentOrderingCode.Text = POSLanguageFunction.GetLanguageText(81, 3, "Current Ref.")
        xcmdRefresh.Text = POSLanguageFunction.GetLanguageText(81, 4, "Refresh")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(81, 5, "Cancel")

        lblHeader.Text = POSLanguageFunction.GetLanguageText(81, 6, "Request Order Ref.")
        ' The header label and the window title both use the same language entry.
        Me.Text = POSLanguageFunction.GetLanguageText(81, 6, "Request Order Ref.")
    End Sub

    Private Sub xcmdDisplayCurrentOrderingCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdDisplayCurrentOrderingCode.Click
        ' Using disposes the current-codes form once its modal dialog closes.
        Using frmOrderingCode As New frmDisplayCurrentOrderingCode(clsVariable)
            frmOrderingCode.ShowDialog()
        End Using
    End Sub
End Class
