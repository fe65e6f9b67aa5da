' Shows a small legend dialog that pairs each reservation-status icon with a text description in a
' list view. The constructor runs the designer setup, keeps the global-variable object passed in,
' sets the captions, and then scales the form, its controls and the list view's columns to the
' screen resolution. The Load event then fills the list view, and the close button closes the
' form.
Imports clsAdjustFormAndControl
Friend Class frmReserveLegend

#Region "Constant Variable"
    Private Const FORM_WIDTH As Integer = 320
    Private Const FORM_HEIGHT As Integer = 304

    'Image index in imagelist
    Private Const IMAGEINDEX_RESERVE As Integer = 0
    Private Const IMAGEINDEX_CONFIRMRESERVE As Integer = 1
    Private Const IMAGEINDEX_CANCELRESERVE As Integer = 2
    Private Const IMAGEINDEX_OPENBILL As Integer = 3
    Private Const IMAGEINDEX_AUTOCANCELRESERVE As Integer = 4
#End Region

    Private clsVariable As ClassGlobalVariable

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobalVariable
        Call SetControlPropertyInForm()

        ' Adjust form according to screen resolution
        Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        ' Adjust control in form according to screen resolution
        AdjustForm.AdjustControlByScreenResolution(Me)
        ' Adjust column width in listview according to screen resolution
        AdjustForm.AdjustColumnInListviewByScreenResolution(lvwDisplayReserveStatus)
    End Sub


#Region "Script for set control property"

    Private Sub SetControlPropertyInForm()
        Call SetTextInControl()
    End Sub

#Region "Script for set text in control"

    Private Sub SetTextInControl()
        chdReserveStatus.Text = "สถานะการจอง"

        xcmdCancel.Text = "ปิด"
        Me.Text = "สัญลักษณ์ของสถานะการจอง"
    End Sub

#End Region

#End Region

#Region "Script for handle some event in form"

#Region "Script for handle event when click"

    Private Sub xcmdCancel_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        Me.Close()
    End Sub

#End Region

#Region "Script for display reserve status description"

    ''' <summary>
    ''' The icon shows in the first column through ImageIndex, and that column's text stays empty.
    ''' The description, added as a subitem, appears in the second column.
    ''' </summary>
    Private Sub InsertDataIntoToListview(ByVal statusImageIndex As Integer, ByVal statusDescription As String)
        Dim lvtListItem As New ListViewItem

        lvtListItem.ImageIndex = statusImageIndex
        lvtListItem.SubItems.Add(statusDescription)
        lvwDisplayReserveStatus.Items.Add(lvtListItem)
    End Sub

    Private Sub InsertReserveStatusDescription()
        ' Clearing first means that running this again does not add the five rows a second time.
        Call lvwDisplayReserveStatus.Items.Clear()
        InsertDataIntoToListview(IMAGEINDEX_RESERVE, "จอง")
        ' The open-bill icon (index 3) is listed second, so rows do not appear in index order.
        InsertDataIntoToListview(IMAGEINDEX_OPENBILL, "มีการเปิดโต๊ะแล้ว")
        InsertDataIntoToListview(IMAGEINDEX_CONFIRMRESERVE, "ยืนยันการจอง")
        InsertDataIntoToListview(IMAGEINDEX_CANCELRESERVE, "ยกเลิกการจอง")
        InsertDataIntoToListview(IMAGEINDEX_AUTOCANCELRESERVE, "จองแต่ลูกค้าไม่มา")
    End Sub

#End Region

#End Region

#Region "Script for handle event occur with form"

    Private Sub frmReserveLegend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call InsertReserveStatusDescription()
    End Sub

#End Region

End Class
