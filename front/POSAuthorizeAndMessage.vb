Imports POSMySQL.POSControl
Imports POSTypeClass

Namespace POSAuthorizeAndMessageModule

    ''' <summary>
    ''' Wraps MessageBox for the front screens and checks a staff member's code, password and
    ''' permission against the database.
    ''' </summary>
    Public Class POSFrontAuthorizeAndMessage

        Public Shared Sub MessageDialog(ByVal messageText As String, ByVal captionText As String, ByVal messageIcon As MessageBoxIcon)
            MessageBox.Show(messageText, captionText, MessageBoxButtons.OK, messageIcon)
        End Sub

        ''' <summary>
        ''' Returns DialogResult.Yes or DialogResult.No, because the dialog has only those two
        ''' buttons.
        ''' </summary>
        Public Shared Function ConfirmDialog(ByVal messageText As String, ByVal captionText As String) As DialogResult
            Return MessageBox.Show(messageText, captionText, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End Function

        ''' <summary>
        ''' Asks for a staff code and password and, when showReason is set, the reasons of
        ''' reasonGroupID and a note (which must be filled when isRequiredNote). The staff must hold
        ''' permissionName and, unless staffID is -1, be that staff. A cancelled or refused request
        ''' gives AuthorizeStaffID -1.
        ''' </summary>
        Public Shared Function AuthorizeStaffPermission(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal staffID As Integer, ByVal permissionName As String, _
                                                        ByVal showReason As Boolean, ByVal isRequiredNote As Boolean, ByVal reasonGroupID As Integer) As Data_POSAuthorize
            ' The result starts as refused, so both early returns below hand back AuthorizeStaffID
            ' -1 with empty staff and reason fields.
            Dim result As New Data_POSAuthorize
            result.AuthorizeStaffID = -1
            ' Reasons are loaded even when showReason is False, because the list box is bound to
            ' them either way and is only hidden.
            Dim dtReason As DataTable = POSDBSQLFront.ListData(conn, Nothing, "Select ReasonID, ReasonText From Reasons Where ReasonGroupID = @p0 Order by ReasonID", reasonGroupID)
            Using frm As New frmAuthorizeStaff(dtReason, showReason, isRequiredNote)
                ' Both the Cancel button and closing the window give a result other than OK, and
                ' nothing is checked against the database in that case.
                If frm.ShowDialog() <> DialogResult.OK Then
                    Return result
                End If
                ' The password is compared as its SHA2 256-bit hash inside the query. When @p3 is
                ' -1, any staff member holding the permission passes; otherwise the code must
                ' belong to that staff ID. For example, staffID 12 with staff 15's code returns no
                ' rows.
                Dim dtStaff As DataTable = POSDBSQLFront.ListData(conn, Nothing, "Select s.StaffID, s.StaffCode, s.StaffFirstName, s.StaffLastName From Staffs s " & _
                    "INNER JOIN StaffPermission sp ON sp.StaffID = s.StaffID AND sp.PermissionName = @p2 " & _
                    "Where s.StaffCode = @p0 AND s.StaffPassword = SHA2(@p1, 256) AND (@p3 = -1 OR s.StaffID = @p3)", _
                    frm.txtStaffCode.Text, frm.txtPassword.Text, permissionName, staffID)
                ' A wrong code, a wrong password and a missing permission all give the same
                ' refused result, with no message.
                If dtStaff.Rows.Count = 0 Then
                    Return result
                End If
                result.AuthorizeStaffID = CInt(dtStaff.Rows(0)("StaffID"))
                result.AuthorizeStaffCode = CStr(dtStaff.Rows(0)("StaffCode"))
                result.AuthorizeStaffFirstName = CStr(dtStaff.Rows(0)("StaffFirstName"))
                result.AuthorizeStaffLastName = CStr(dtStaff.Rows(0)("StaffLastName"))
                Dim reasonText As New List(Of String)
                Dim reasonID As New List(Of Integer)
                ' Each checked item is a DataRowView of dtReason, because the list box is bound to
                ' that table.
                For Each reason As DataRowView In frm.lstReason.CheckedItems
                    reasonID.Add(CInt(reason("ReasonID")))
                    reasonText.Add(CStr(reason("ReasonText")))
                Next
                ' The note is added after the reason texts and is not given an ID. For example,
                ' the reasons "Wrong item" and "Customer left" plus the note "table 4" give "Wrong
                ' item, Customer left, table 4".
                If Trim(frm.txtNote.Text) <> "" Then
                    reasonText.Add(Trim(frm.txtNote.Text))
                End If
                result.ReasonID = reasonID.ToArray()
                result.AllReasonText = String.Join(", ", reasonText)
            End Using
            Return result
        End Function

    End Class

    ''' <summary>
    ''' The staff authorization dialog.
    ''' </summary>
    Friend Class frmAuthorizeStaff
        Inherits Form

        ''' <summary>
        ''' The controls use fixed pixel positions inside a 332 x 268 client area.
        ''' </summary>
        Friend txtStaffCode As New TextBox With {.Name = "txtStaffCode", .Location = New Point(120, 12), .Width = 200}
        Friend txtPassword As New TextBox With {.Name = "txtPassword", .Location = New Point(120, 42), .Width = 200, .PasswordChar = "*"c}
        Friend lstReason As New CheckedListBox With {.Name = "lstReason", .Location = New Point(12, 72), .Size = New Size(308, 120), .CheckOnClick = True}
        Friend txtNote As New TextBox With {.Name = "txtNote", .Location = New Point(120, 200), .Width = 200}
        ''' <summary>
        ''' Setting DialogResult on the button makes a click close the form with OK, so no click
        ''' handler is needed.
        ''' </summary>
        Private cmdOK As New Button With {.Name = "cmdOK", .Text = "OK", .Location = New Point(164, 232), .DialogResult = DialogResult.OK}
        Private cmdCancel As New Button With {.Name = "cmdCancel", .Text = "Cancel", .Location = New Point(245, 232), .DialogResult = DialogResult.Cancel}
        Private isRequiredNote As Boolean

        ''' <summary>
        ''' The reason list is bound to dtReason and shows ReasonText, while the whole row stays
        ''' available for reading ReasonID back.
        ''' </summary>
        Friend Sub New(ByVal dtReason As DataTable, ByVal showReason As Boolean, ByVal requiredNote As Boolean)
            Text = "Authorize"
            ClientSize = New Size(332, 268)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            lstReason.DataSource = dtReason
            lstReason.DisplayMember = "ReasonText"
            lstReason.Visible = showReason
            isRequiredNote = requiredNote
            Controls.AddRange(New Control() {New Label With {.Text = "Staff code", .Location = New Point(12, 15)}, txtStaffCode, _
                                             New Label With {.Text = "Password", .Location = New Point(12, 45)}, txtPassword, lstReason, _
                                             New Label With {.Text = "Note", .Location = New Point(12, 203)}, txtNote, cmdOK, cmdCancel})
            AcceptButton = cmdOK
            CancelButton = cmdCancel
            ' Running the check once here makes OK start disabled when a note is required and
            ' still empty.
            AddHandler txtNote.TextChanged, AddressOf SetOKEnabled
            SetOKEnabled(Me, EventArgs.Empty)
        End Sub

        Private Sub SetOKEnabled(ByVal sender As Object, ByVal e As EventArgs)
            ' A note of only spaces counts as empty.
            cmdOK.Enabled = Not isRequiredNote OrElse Trim(txtNote.Text) <> ""
        End Sub
    End Class

End Namespace
