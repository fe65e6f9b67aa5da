' Dialog asking how many copies to print, with a default and a minimum given by the caller. OK
' closes only when the typed count reaches the minimum, otherwise a message naming the minimum is
' shown. Non-digit keys are blocked and Enter moves focus to OK. After closing, the caller reads
' NoCopy, which never returns less than the minimum.
Imports POSAuthorizeAndMessageModule
Imports FrontUtil

Class frmNoCopy
    Private clsVariable As ClassGlobalVariable
    Private _minimumAmount As Integer

#Region "property"
    Public ReadOnly Property NoCopy() As Integer
        Get
            ' Clamps upward, e.g. minimum 2 with control value 1 returns 2, while 3 stays 3.
            Return Math.Max(CInt(Me.nudNoCopy.Value), _minimumAmount)
        End Get
    End Property
#End Region

#Region "Constructor"

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal defaultAmount As Integer, ByVal minimumAmount As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobalVariable
        ' The default goes into Text; OK checks Text while NoCopy reads Value.
        nudNoCopy.Text = CType(defaultAmount, String)
        _minimumAmount = minimumAmount
        Me.BackColor = Color.Lavender
        SetTextInControl()
    End Sub


#End Region

#Region "Form event"
    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click

        ' E.g. minimum 1 and text "0" keeps the dialog open and shows the message followed by 1.
        If CType(nudNoCopy.Text, Integer) >= _minimumAmount Then
            Me.Close()
        Else
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(3, 6, "จำนวนชุดที่ต้องการพิมพ์ห้ามน้อยกว่า") + " " + CType(_minimumAmount, String), POSLanguageFunction.GetLanguageText(3, 5, "ผิดพลาด"), MessageBoxIcon.Exclamation)
        End If
    End Sub


    Private Sub frmNoCopy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Puts focus on the count so typing starts there at once.
        Me.nudNoCopy.Select()
    End Sub

#End Region

    Private Sub nudNoCopy_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudNoCopy.KeyPress

        Dim keyChar As Char = e.KeyChar
        Select Case keyChar
            ' Enter only moves focus to OK; it does not run the minimum check itself.
            Case Chr(Keys.Enter)
                xcmdOk.Select()
            ' Digits and Backspace pass through; any other key is swallowed by setting Handled.
            Case "0"c To "9"c, Chr(Keys.Back)
            Case Else
                e.Handled = True
        End Select
    End Sub

#Region "Other"

    Private Sub SetTextInControl()
        Me.lblNoCopy.Text = POSLanguageFunction.GetLanguageText(3, 1, "จำนวนที่ต้องการ")
        Me.lblNumber.Text = POSLanguageFunction.GetLanguageText(3, 2, "ชุด")
        Me.xcmdOk.Text = POSLanguageFunction.GetLanguageText(3, 3, "ตกลง")
        Me.Text = POSLanguageFunction.GetLanguageText(3, 4, "จำนวนที่พิมพ์")
    End Sub

#End Region

End Class
