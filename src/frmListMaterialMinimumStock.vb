' Shows a window listing the materials whose stock is below their minimum, and reports back
' whether the user chose to exit the program. The constructor receives the global variable object,
' the material list and a start-up flag. Load fills the list view from the stored list. Refresh
' reloads the list through RefreshCurrentMinimumStockList and redraws it. In start-up mode, Close
' only closes once a refresh leaves the list empty. The caller then reads ExitProgramResult after
' the form closes.
Imports POSInventoryStockCardModule
Imports POSInventoryStockCardModule.InventoryModule
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports MyXPButton.MyXPButton
Imports MyXPButton.emunType
Imports ExtendedDotNET.Controls.Panels
Imports ExtendedDotNET.Controls
Imports FrontUtil.clsUtilData
Imports FrontUtil.POSLanguageFunction
Imports clsAdjustFormAndControl

Friend Class frmListMaterialMinimumStock

    '--------------------------------
    'Data Member
    '--------------------------------
    Private _displayMaterialMinimumStockList As List(Of MaterialForDisplayMinimumStock_Data)
    ''' <summary>
    ''' True puts the form in start-up mode: the Exit Program button is shown and Close is blocked
    ''' while materials remain below minimum.
    ''' </summary>
    Private _displayAtStartProgram As Boolean
    ''' <summary>
    ''' Stays No unless the Exit Program button is pressed, which sets it to Yes.
    ''' </summary>
    Private _exitProgramResult As DialogResult
    'For Use with Global Varriable 
    Private clsVariable As ClassGlobalVariable

    '--------------------------------
    'Constant
    '--------------------------------
    Const FORM_WIDTH As Integer = 851
    Const FORM_HEIGHT As Integer = 684

    ''' <summary>
    ''' Sub-item indexes in each list view row. Index 0 is the row's own empty text, so the data
    ''' columns start at 1, in the order InsertMinimumStockListIntoListView adds them.
    ''' </summary>
    Const POSITION_MATERIALCODE As Integer = 1
    Const POSITION_MATERIALNAME As Integer = 2
    Const POSITION_MINIMUMAMOUNT As Integer = 3
    Const POSITION_CURRENTAMOUNT As Integer = 4
    Const POSITION_UNITNAME As Integer = 5
    Const POSITION_MATERIALID As Integer = 6

    '----------------------------------
    'Property
    '----------------------------------
    Public ReadOnly Property ExitProgramResult() As DialogResult
        Get
            Return _exitProgramResult
        End Get
    End Property


    '----------------------------------
    'Method
    '----------------------------------
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal materialMinimumStockList As List(Of MaterialForDisplayMinimumStock_Data), ByVal displayAtStartProgram As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Adjust form size by screen resolution
        Dim oriSize As New Size(FORM_WIDTH, FORM_HEIGHT)
        ' Resizes the form first, so that the control and column adjustments that follow work on
        ' the scaled form.
        Me.Size = AdjustSizeByScreenResolution(oriSize)

        'Adjust all control size
        AdjustControlByScreenResolution(Me)
        AdjustColumnInListviewByScreenResolution(lvwDisplayMaterialAmount)

        ' Keeps the global object so that later refreshes can pass it to
        ' RefreshCurrentMinimumStockList.
        clsVariable = clsGlobal

        _displayAtStartProgram = displayAtStartProgram
        SetTextInControl()
        ' Stores the caller's list object itself; the list view is filled from it later, in Load.
        _displayMaterialMinimumStockList = materialMinimumStockList
    End Sub

    Private Sub InsertMinimumStockListIntoListView()
        ' Clears the rows first, so a refresh replaces them instead of appending duplicates.
        lvwDisplayMaterialAmount.Items.Clear()
        ' Nothing converts to 0 here, so the loop covers every entry; an empty list gives no rows.
        For iCount As Integer = Nothing To _displayMaterialMinimumStockList.Count - 1
            Dim fixAssetAmountData As MaterialForDisplayMinimumStock_Data = _displayMaterialMinimumStockList(iCount)
            Dim item As ListViewItem = New ListViewItem
            item.SubItems.Add(fixAssetAmountData.MaterialCode)
            item.SubItems.Add(fixAssetAmountData.MaterialName)
            ' Both amounts are formatted with the shared price format before display.
            item.SubItems.Add(Format(fixAssetAmountData.MimimumStock_DisplayAmount, StringFormat_Price))
            item.SubItems.Add(Format(fixAssetAmountData.CurrentStock_DisplayAmount, StringFormat_Price))
            item.SubItems.Add(fixAssetAmountData.UnitName)
            item.SubItems.Add(fixAssetAmountData.MaterialID)

            lvwDisplayMaterialAmount.Items.Add(item)
        Next
    End Sub


    '-------------------------------------
    ' Event handler 
    '-------------------------------------
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        ' In start-up mode the list is refreshed before the check, so the decision uses current
        ' stock rather than the list as it was first shown.
        If _displayAtStartProgram = True Then
            xcmdRefreshData.PerformClick()

            ' Count = Nothing compares with 0: an empty list lets the form close with result No.
            If _displayMaterialMinimumStockList.Count = Nothing Then
                _exitProgramResult = DialogResult.No
            Else
                Dim lblExitProgramMsg As String = GetLanguageText(79, 10, "โปรแกรมไม่อนุญาตให้ใช้งานเนื่องจากยังมีวัตถุดิบที่มีจำนวนต่ำกว่าค่าที่ตั้งไว้ กรุณาทำการรับวัตถุดิบเพิ่มก่อน")
                MessageDialog(lblExitProgramMsg, "", MessageBoxIcon.Exclamation)
                ' Leaves the form open with its result unchanged, so the user must restock, or
                ' press Exit Program.
                Exit Sub
            End If
        Else
            ' Outside start-up mode, Close always closes with result No.
            _exitProgramResult = DialogResult.No
        End If

        Me.Close()

    End Sub

    Private Sub frmListMaterialMinimumStock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        xcmdExitProgram.Visible = _displayAtStartProgram
        ' Resets the result on every load, so an earlier Yes does not carry over.
        _exitProgramResult = DialogResult.No

        InsertMinimumStockListIntoListView()
    End Sub


    '-----------------------------------
    'Multi Language
    '-----------------------------------
    Private Sub SetTextInControl()
        lblHeader.Text = GetLanguageText(79, 1, "วัตถุดิบที่มีค่าติดลบหรือต่ำกว่าค่าต่ำสุด")
        chdMaterialCode.Text = GetLanguageText(79, 2, "รหัสวัตถุดิบ")
        chdMaterialName.Text = GetLanguageText(79, 3, "รายการวัตถุดิบ")
        chdMinimumAmount.Text = GetLanguageText(79, 4, "จำนวนต่ำสุด")
        chdCurrentAmount.Text = GetLanguageText(79, 5, "จำนวน ณ ปัจจุบัน")
        chdUnitName.Text = GetLanguageText(79, 6, "หน่วย")
        xcmdRefreshData.Text = GetLanguageText(79, 7, "Refresh")
        cmdClose.Text = GetLanguageText(79, 8, "ปิด")
        xcmdExitProgram.Text = GetLanguageText(79, 9, "Exit Program")
        Me.Text = GetLanguageText(79, 1, "วัตถุดิบที่มีค่าติดลบหรือต่ำกว่าค่าต่ำสุด")
    End Sub

    Private Sub xcmdRefreshData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdRefreshData.Click
        ' When the refresh reports failure, the list view keeps its current rows.
        If RefreshCurrentMinimumStockList(clsVariable, _displayMaterialMinimumStockList) = False Then
            Exit Sub
        End If

        InsertMinimumStockListIntoListView()
    End Sub

    Private Sub xcmdExitProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdExitProgram.Click
        ' Yes tells the caller that the user chose to exit the program from this form.
        _exitProgramResult = DialogResult.Yes

        Me.Close()
    End Sub
End Class
