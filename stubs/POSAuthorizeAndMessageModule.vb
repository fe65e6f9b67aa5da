' Stand-in for the maker's POSAuthorizeAndMessageModule library: the front end's message and
' confirm dialogs and its staff permission / authorization / reason prompts, rebuilt from their
' callers in src/.
' MessageDialog and ConfirmDialog are real small WinForms dialogs (frmPOSMessage below), so a test
' can find the open dialog in Application.OpenForms and press its buttons. The permission, staff
' authorization and reason members read staff permissions (Staffs.StaffRoleID, StaffPermission,
' PermissionItem); a reason is typed into the authorization dialog. Those still unwritten throw
' NotImplementedException.
Namespace POSAuthorizeAndMessageModule

    Public NotInheritable Class POSFrontAuthorizeAndMessage

        ''' <summary>
        ''' Reason/permission groups handed to AuthorizeReason by the move-order code.
        ''' </summary>
        Public Enum POSPermissionAuthorize
            MoveOrder
            MoveOrderFromChangeProductFunction
        End Enum

        Private Sub New()
        End Sub

#Region "Message dialogs"

        ''' <summary>
        ''' Shows a message with one OK button and waits until it is closed.
        ''' </summary>
        Public Shared Sub MessageDialog(ByVal messageText As String, ByVal titleText As String, ByVal icon As MessageBoxIcon)
            Using dlg As New frmPOSMessage(messageText, titleText, icon, False)
                dlg.ShowDialog()
            End Using
        End Sub

        ''' <summary>
        ''' Asks a Yes/No question. Returns DialogResult.Yes or DialogResult.No (closing the dialog
        ''' any other way counts as No).
        ''' </summary>
        Public Shared Function ConfirmDialog(ByVal messageText As String, ByVal titleText As String) As DialogResult
            Using dlg As New frmPOSMessage(messageText, titleText, MessageBoxIcon.Question, True)
                If dlg.ShowDialog() = DialogResult.Yes Then
                    Return DialogResult.Yes
                End If
                Return DialogResult.No
            End Using
        End Function

#End Region

#Region "Staff permission and authorization"

        ''' <summary>
        ''' True when the staff holds the named permission; otherwise shows the title/message when
        ''' showMessage is True and returns False.
        ''' </summary>
        Public Shared Function StaffHasThisPermission(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                      ByVal staffID As Integer, ByVal permissionName As String,
                                                      ByVal noPermissionTitle As String, ByVal noPermissionMessage As String,
                                                      ByVal showMessage As Boolean) As Boolean
            ' A staff holds a permission through the role set on the staff (Staffs.StaffRoleID).
            Dim dt As DataTable = StubSql.Query(objCnn, "Select sp.PermissionItemID From Staffs s, StaffPermission sp, PermissionItem p " & _
                                                "Where s.StaffID = @p0 AND sp.StaffRoleID = s.StaffRoleID AND sp.PermissionItemID = p.PermissionItemID " & _
                                                "AND p.PermissionName = @p1", staffID, permissionName)
            If dt.Rows.Count > 0 Then Return True
            If showMessage Then MessageDialog(noPermissionMessage, noPermissionTitle, MessageBoxIcon.Exclamation)
            Return False
        End Function

        ''' <summary>
        ''' Checks the staff's permission for the function and, when missing, asks another staff to
        ''' authorize (optionally with a reason of the given reason type). AuthorizeStaffID -1 in the
        ''' result means nobody authorized.
        ''' </summary>
        Public Shared Function StaffAutorizeThisFunction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                         ByVal staffID As Integer, ByVal permissionName As String,
                                                         ByVal noPermissionTitle As String, ByVal noPermissionMessage As String,
                                                         ByVal alwaysAskAuthorize As Boolean, ByVal allowEnterReason As Boolean,
                                                         ByVal requireReason As Boolean, ByVal reasonTypeID As Integer) As POSTypeClass.Data_POSAuthorize
            Dim askStaff As Boolean = alwaysAskAuthorize OrElse _
                Not StaffHasThisPermission(dbUtil, objCnn, staffID, permissionName, noPermissionTitle, noPermissionMessage, False)
            Return Authorize(dbUtil, objCnn, staffID, permissionName, noPermissionTitle, noPermissionMessage, askStaff, allowEnterReason, requireReason)
        End Function

        ''' <summary>
        ''' Authorized by staffID itself when askStaff is False and no reason is asked for; otherwise
        ''' frmPOSAuthorize asks for another staff holding the permission (askStaff) and the reason
        ''' (allowEnterReason). AuthorizeStaffID -1 in the result means nobody authorized.
        ''' </summary>
        Private Shared Function Authorize(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                          ByVal staffID As Integer, ByVal permissionName As String,
                                          ByVal titleText As String, ByVal messageText As String, ByVal askStaff As Boolean,
                                          ByVal allowEnterReason As Boolean, ByVal requireReason As Boolean) As POSTypeClass.Data_POSAuthorize
            Dim result As New POSTypeClass.Data_POSAuthorize()
            result.AuthorizeStaffID = staffID
            If askStaff = False AndAlso allowEnterReason = False Then Return result
            result.AuthorizeStaffID = -1
            Using dlg As New frmPOSAuthorize(titleText, messageText, askStaff, allowEnterReason)
                If dlg.ShowDialog() <> DialogResult.OK Then Return result
                If requireReason AndAlso dlg.txtReason.Text.Trim() = "" Then
                    MessageDialog("Please enter the reason.", titleText, MessageBoxIcon.Exclamation)
                    Return result
                End If
                If allowEnterReason Then
                    result.ReasonText = dlg.txtReason.Text.Trim()
                    result.AllReasonText = result.ReasonText
                End If
                If askStaff = False Then
                    result.AuthorizeStaffID = staffID
                    Return result
                End If
                Dim dt As DataTable = StubSql.Query(objCnn, "Select StaffID From Staffs Where StaffCode = @p0 AND StaffPassword = @p1", _
                                                    dlg.txtStaffCode.Text, dlg.txtPassword.Text)
                If dt.Rows.Count = 0 Then
                    MessageDialog("Staff code or password is wrong.", titleText, MessageBoxIcon.Exclamation)
                    Return result
                End If
                Dim authorizeStaffID As Integer = CInt(dt.Rows(0)("StaffID"))
                If StaffHasThisPermission(dbUtil, objCnn, authorizeStaffID, permissionName, titleText, messageText, True) Then
                    result.AuthorizeStaffID = authorizeStaffID
                End If
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Asks a staff holding the named permission to authorize. AuthorizeStaffID -1 in the result
        ''' means nobody authorized.
        ''' </summary>
        Public Shared Function AuthorizeStaffPermission(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                        ByVal staffID As Integer, ByVal permissionName As String,
                                                        ByVal allowEnterReason As Boolean, ByVal requireReason As Boolean,
                                                        ByVal reasonTypeID As Integer) As POSTypeClass.Data_POSAuthorize
            ' staffID -1 (no staff given) or a staff without the permission: another staff must authorize.
            Dim askStaff As Boolean = Not StaffHasThisPermission(dbUtil, objCnn, staffID, permissionName, "", "", False)
            Return Authorize(dbUtil, objCnn, staffID, permissionName, permissionName, permissionName, askStaff, allowEnterReason, requireReason)
        End Function

        ''' <summary>
        ''' Fills the staff part of an authorization that came with its reason from elsewhere (web
        ''' service callers).
        ''' </summary>
        Public Shared Sub SetAuthorizeStaffData(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                                ByVal staffID As Integer, ByRef authorizeData As POSTypeClass.Data_POSAuthorize)
            If authorizeData Is Nothing Then authorizeData = New POSTypeClass.Data_POSAuthorize()
            authorizeData.AuthorizeStaffID = staffID
        End Sub

#End Region

#Region "Reasons"

        ''' <summary>
        ''' Asks for the reason(s) of the given reason type. Empty ReasonText and no ReasonID mean the
        ''' prompt was dismissed.
        ''' </summary>
        Public Shared Function AuthorizeReason(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection,
                                               ByVal reasonTypeID As Integer) As POSTypeClass.Data_POSAuthorize
            ' The reason is typed into frmPOSAuthorize (its staff fields are not used); Cancel gives an empty reason.
            Using dlg As New frmPOSAuthorize("Reason", "Please enter the reason.", False, True)
                If dlg.ShowDialog() <> DialogResult.OK Then Return New POSTypeClass.Data_POSAuthorize()
                Return ReturnReasonData(dlg.txtReason.Text.Trim(), New Integer() {})
            End Using
        End Function

        ''' <summary>
        ''' Builds the authorization/reason data from a reason text and the chosen reason IDs.
        ''' </summary>
        Public Shared Function ReturnReasonData(ByVal reasonText As String, ByVal reasonID() As Integer) As POSTypeClass.Data_POSAuthorize
            Return New POSTypeClass.Data_POSAuthorize() With {.ReasonText = reasonText, .ReasonID = reasonID, .AllReasonText = reasonText}
        End Function

#End Region

    End Class

    ''' <summary>
    ''' The staff authorization dialog: staff code (txtStaffCode) and password (txtPassword) when
    ''' another staff must authorize, the reason (txtReason) when one is asked for, btnOK and
    ''' btnCancel; lblMessage says what is asked for.
    ''' </summary>
    Friend Class frmPOSAuthorize
        Inherits Form

        Friend WithEvents lblMessage As Label
        Friend WithEvents txtStaffCode As TextBox
        Friend WithEvents txtPassword As TextBox
        Friend WithEvents txtReason As TextBox
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button

        Public Sub New(ByVal titleText As String, ByVal messageText As String, ByVal askStaff As Boolean, ByVal allowEnterReason As Boolean)
            Me.Text = titleText
            Me.Name = "frmPOSAuthorize"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(420, 250)
            Me.Font = New Font("Tahoma", 11.25!, FontStyle.Regular, GraphicsUnit.Point)

            lblMessage = New Label() With {.Name = "lblMessage", .Text = messageText, .Location = New Point(16, 12), .Size = New Size(388, 50)}
            Me.Controls.Add(lblMessage)
            Me.Controls.Add(New Label() With {.Text = "Staff code", .Location = New Point(16, 72), .Size = New Size(120, 26)})
            txtStaffCode = New TextBox() With {.Name = "txtStaffCode", .Location = New Point(140, 70), .Size = New Size(264, 26)}
            Me.Controls.Add(txtStaffCode)
            Me.Controls.Add(New Label() With {.Text = "Password", .Location = New Point(16, 110), .Size = New Size(120, 26)})
            txtPassword = New TextBox() With {.Name = "txtPassword", .Location = New Point(140, 108), .Size = New Size(264, 26), .UseSystemPasswordChar = True}
            Me.Controls.Add(txtPassword)
            Me.Controls.Add(New Label() With {.Text = "Reason", .Location = New Point(16, 148), .Size = New Size(120, 26), .Visible = allowEnterReason})
            txtReason = New TextBox() With {.Name = "txtReason", .Location = New Point(140, 146), .Size = New Size(264, 26), .Visible = allowEnterReason}
            Me.Controls.Add(txtReason)
            txtStaffCode.Enabled = askStaff
            txtPassword.Enabled = askStaff
            btnOK = New Button() With {.Name = "btnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(110, 192), .Size = New Size(90, 36)}
            btnCancel = New Button() With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(220, 192), .Size = New Size(90, 36)}
            Me.Controls.Add(btnOK)
            Me.Controls.Add(btnCancel)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

    End Class

    ''' <summary>
    ''' The small dialog behind MessageDialog (OK) and ConfirmDialog (Yes / No).
    ''' Buttons are named btnOK, btnYes and btnNo; the text label is lblMessage.
    ''' </summary>
    Friend Class frmPOSMessage
        Inherits Form

        Friend WithEvents lblMessage As Label
        Friend WithEvents picIcon As PictureBox
        Friend WithEvents btnOK As Button
        Friend WithEvents btnYes As Button
        Friend WithEvents btnNo As Button

        Public Sub New(ByVal messageText As String, ByVal titleText As String, ByVal icon As MessageBoxIcon, ByVal isConfirm As Boolean)
            Me.Text = titleText
            Me.Name = If(isConfirm, "frmPOSConfirm", "frmPOSMessage")
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(420, 170)
            Me.Font = New Font("Tahoma", 11.25!, FontStyle.Regular, GraphicsUnit.Point)

            Dim textLeft As Integer = 16
            Dim iconImage As Icon = IconFor(icon)
            If iconImage IsNot Nothing Then
                picIcon = New PictureBox()
                picIcon.Name = "picIcon"
                picIcon.Location = New Point(16, 20)
                picIcon.Size = New Size(32, 32)
                picIcon.SizeMode = PictureBoxSizeMode.CenterImage
                picIcon.Image = iconImage.ToBitmap()
                Me.Controls.Add(picIcon)
                textLeft = 60
            End If

            lblMessage = New Label()
            lblMessage.Name = "lblMessage"
            lblMessage.Text = messageText
            lblMessage.Location = New Point(textLeft, 16)
            lblMessage.Size = New Size(Me.ClientSize.Width - textLeft - 16, 90)
            lblMessage.TextAlign = ContentAlignment.MiddleLeft
            Me.Controls.Add(lblMessage)

            If isConfirm Then
                btnYes = NewButton("btnYes", "Yes", DialogResult.Yes, New Point(110, 118))
                btnNo = NewButton("btnNo", "No", DialogResult.No, New Point(220, 118))
                Me.AcceptButton = btnYes
                Me.CancelButton = btnNo
            Else
                btnOK = NewButton("btnOK", "OK", DialogResult.OK, New Point(165, 118))
                Me.AcceptButton = btnOK
                Me.CancelButton = btnOK
            End If
        End Sub

        Private Function NewButton(ByVal buttonName As String, ByVal buttonText As String, ByVal result As DialogResult, ByVal location As Point) As Button
            Dim b As New Button()
            b.Name = buttonName
            b.Text = buttonText
            b.DialogResult = result
            b.Location = location
            b.Size = New Size(90, 36)
            Me.Controls.Add(b)
            Return b
        End Function

        Private Shared Function IconFor(ByVal icon As MessageBoxIcon) As Icon
            Select Case icon
                Case MessageBoxIcon.Error   ' also Hand and Stop
                    Return SystemIcons.Error
                Case MessageBoxIcon.Exclamation   ' also Warning
                    Return SystemIcons.Exclamation
                Case MessageBoxIcon.Information   ' also Asterisk
                    Return SystemIcons.Information
                Case MessageBoxIcon.Question
                    Return SystemIcons.Question
                Case Else
                    Return Nothing
            End Select
        End Function

    End Class

End Namespace
