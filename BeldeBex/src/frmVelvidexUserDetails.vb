Option Strict Off
Option Explicit On

Public Class frmVelvidexUserDetails
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' One User instance is shared by PopulateData, ClearControl and SaveUser, so whatever Retrieve
    ''' or Clear last loaded into it is what SaveUser edits and writes back.
    ''' </summary>
    Private User As New User(mbAccessDatabase, mstrConn)

    ''' <summary>
    ''' Set True only when SaveUser succeeds. Cancel and a failed save reset it to False, so the
    ''' caller can read UserModified after the dialog closes to decide whether to refresh.
    ''' </summary>
    Private mbUserModified As Boolean = False
	''' <summary>
	''' Starts as the id passed to PopulateData and is replaced by the personnel id chosen through
	''' btnPersonnelLink. It is the key passed to Update and to the access and personnel forms. A
	''' value of 0 blocks saving in btnOKClick.
	''' </summary>
	Private mintUserId As Integer
	Private mbNewUser As Boolean
	
	Public Property UserModified() As Boolean
		Get
			UserModified = mbUserModified
		End Get
		Set(ByVal Value As Boolean)
			mbUserModified = Value
		End Set
	End Property
	
	Public Property NewUser() As Boolean
		Get
			NewUser = mbNewUser
		End Get
		Set(ByVal Value As Boolean)
			mbNewUser = Value
		End Set
	End Property
	
	''' <summary>
	''' Call this before showing the form. The combo is filled first so that the SelectedValue
	''' assignments below can find a matching item. For an existing record the personnel name is
	''' built as "Surname, Forenames", e.g. "Smith" and "John" give "Smith, John", while blank
	''' forenames leave just "Smith".
	''' </summary>
	Function PopulateData(ByVal intUserid As Integer, ByVal bNewRecord As Boolean)
		PopulateStandardCombo(cboAccessLevel, "mntAccessLevel")
		mintUserId = intUserid
		mbNewUser = bNewRecord
		
		txtUserId.Text = mintUserId.ToString
		
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        With User

            If bNewRecord Then
                .Clear()
                Me.Text = "New User Details"
                btnPersonnelLink.Visible = True
                btnViewPerson.Visible = False
                chkRestricted.Checked = False
                chkDisabled.Checked = False
                cboAccessLevel.SelectedValue = "1"
                txtPassword.Enabled = True
                ' Chr(0) as PasswordChar shows the typed text unmasked while a new password is
                ' entered.
                txtPassword.PasswordChar = Chr(0)
            Else
                .Retrieve(mintUserId, False)

                txtUsername.Text = .UserName.ToString
                txtPassword.Text = .UserPassword.ToString
                Dim sPersonnelDetail As String = .PersonSurname.ToString
                'add the surname
                txtSurname.Text = sPersonnelDetail
                If .PersonForenames.ToString <> "" Then
                    'may need to add a comma and the forenames
                    sPersonnelDetail = sPersonnelDetail & ", " & .PersonForenames.ToString
                End If
                txtPersonnelName.Text = sPersonnelDetail
                txtForenames.Text = .PersonForenames.ToString
                ' A stored UserLevel of 1 means restricted. SaveUser writes it back as 1 or 0 from
                ' this checkbox.
                chkRestricted.Checked = IIf(.UserLevel = 1, True, False) 'Velvidex doesn't implement the restricted access at present
                chkDisabled.Checked = .UserDisabled
                cboAccessLevel.SelectedValue = .UserAccess.ToString
                txtPassword.Enabled = False
                txtPassword.PasswordChar = "*"

                'Velvidex doesn't allow access to be set but will for all fields for account types other than admin
                If cboAccessLevel.SelectedValue = 0 Then
                    ' Access value 0 forces restriction off and locks the checkbox. The same rule
                    ' is repeated here because SelectionChangeCommitted does not fire for
                    ' SelectedValue set in code.
                    chkRestricted.Checked = False
                    chkRestricted.Enabled = False
                Else
                    chkRestricted.Enabled = True
                End If
                Me.Text = Trim(txtUsername.Text) & " - User Details"
                btnPersonnelLink.Visible = False
                ' The access button follows the restricted checkbox, as
                ' chkRestrictedCheckedChanged does afterwards.
                btnSetAccess.Enabled = chkRestricted.Checked
                btnViewPerson.Visible = True

                ' The account with id 1 cannot have its name, disabled state, access level or
                ' person view changed.
                If mintUserId = 1 Then
                    txtUsername.Enabled = False
                    chkDisabled.Enabled = False
                    btnViewPerson.Enabled = False
                    cboAccessLevel.Enabled = False
                End If
			End If
		End With
		
		Cursor.Current = System.Windows.Forms.Cursors.Default
		
	End Function
	
	''' <summary>
	''' Loads the record into the shared User, then blanks only the three name boxes. Nothing inside
	''' the With block reads from User.
	''' </summary>
	Function ClearControl(ByVal UserId As Integer)
		mintUserId = UserId
        User.Retrieve(mintUserId, False)
		
		With User
			txtPersonnelName.Text = ""
			txtSurname.Text = ""
			txtForenames.Text = ""
		End With
	End Function
	
	''' <summary>
	''' Checks run in order: username present, username at least three characters, then a single
	''' If/ElseIf chain. Only its final Else saves and closes the form. The six-character rule
	''' applies only while the password box is enabled, i.e. for a new user or after Clear Password,
	''' so stored passwords are not rechecked.
	''' </summary>
	Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		
		'Velvidex does not appear to have a personnel id (forename and surname are held with the username)
		'Velvidex allows users to be created without being linked to a personnel record
		
		If txtUsername.Text = "" Then
			MsgBox("Please enter a user name for the user account.", MsgBoxStyle.Exclamation, mstrMessageCaption)
			txtUsername.Focus()
			Exit Sub
		End If
		
		If Len(txtUsername.Text) < 3 Then
			MsgBox("Please enter a user name of at least three characters.", MsgBoxStyle.Exclamation, mstrMessageCaption)
			txtUsername.Focus()
			Exit Sub
		End If
		
		If txtPassword.Text = "" Then
			MsgBox("Please enter a password for the user account.", MsgBoxStyle.Exclamation, mstrMessageCaption)
			If txtPassword.Enabled = True Then
				txtPassword.Focus()
				Exit Sub
			End If
		ElseIf txtPassword.Enabled = True AndAlso Len(txtPassword.Text) < 6 Then 
			MsgBox("Please enter a password of at least six characters.", MsgBoxStyle.Exclamation, mstrMessageCaption)
			If txtPassword.Enabled = True Then
				txtPassword.Focus()
				Exit Sub
			End If
		ElseIf mintUserId = 0 Then 
			MsgBox("A user account must be linked to a personnel record.", MsgBoxStyle.Exclamation, mstrMessageCaption)
			If btnPersonnelLink.Visible = True Then
				btnPersonnelLink.Focus()
				Exit Sub
			End If
		Else
			' The form closes whether or not the save succeeded. UserModified tells the caller
			' which happened.
			If Not SaveUser() Then
				MsgBox("User details could not be updated.", MsgBoxStyle.Critical, mstrMessageCaption)
                mbUserModified = False
			Else
                mbUserModified = True
			End If
			Me.Close()
		End If
		
	End Sub
	
	''' <summary>
	''' Copies the control values into User and calls Update with the current id and the new-record
	''' flag. It returns False either after Update fails, with its own message, or when any error
	''' jumps to ErrorTag. Both paths restore the cursor.
	''' </summary>
	Private Function SaveUser()

		On Error GoTo ErrorTag
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        With User
            .UserPassword = txtPassword.Text
            .UserName = txtUsername.Text
            .UserAccess = cboAccessLevel.SelectedValue
            .UserLevel = IIf(chkRestricted.Checked = True, 1, 0)
            .UserDisabled = IIf(chkDisabled.Checked = True, 1, 0)
            If mbNewUser Then
                ' For a new user the id comes from the personnel link, so the record is keyed by
                ' the chosen person.
                .UserId = mintUserId
            End If

            If Not .Update(mintUserId, mbNewUser) Then
                MsgBox("Could not update User details.", MsgBoxStyle.Critical, mstrMessageCaption)
                SaveUser = False
                GoTo SetShortcuts
            End If
        End With
		SaveUser = True
		
SetShortcuts: 
		Cursor.Current = System.Windows.Forms.Cursors.Default
		' Exit Function stops the success path from falling into ErrorTag and overwriting the
		' result with False.
		Exit Function
ErrorTag: 
		Cursor.Current = System.Windows.Forms.Cursors.Default
		SaveUser = False
		
	End Function
	
	Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		
        mbUserModified = False

	End Sub
	
	''' <summary>
	''' Re-enabling and unmasking the box means the replacement password goes through the length
	''' check in btnOKClick.
	''' </summary>
	Private Sub btnClearPasswordClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearPassword.Click
		
		txtPassword.Text = ""
		txtPassword.Enabled = True
		txtPassword.PasswordChar = Chr(0)
		txtPassword.Focus()
		
	End Sub
	
	''' <summary>
	''' The id and name change only when the selection form reports ChangePersonnel. On error, only
	''' the cursor is reset.
	''' </summary>
	Private Sub btnPersonnelLinkClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersonnelLink.Click
		
		Dim frmPersonnel As New frmPersonnelSelect

		On Error GoTo ErrorTag

		frmPersonnel.ShowDialog()

		With frmPersonnel
			If .ChangePersonnel = True Then
				mintUserId = .PersonnelId
				txtUserId.Text = mintUserId.ToString
				txtPersonnelName.Text = .PersonnelName.ToString
			End If
		End With

		frmPersonnel.Dispose()
		frmPersonnel = Nothing
		
		Exit Sub
		
ErrorTag: 
		Cursor.Current = System.Windows.Forms.Cursors.Default
		
	End Sub
	
	''' <summary>
	''' Shared by the password and username boxes. It lets through digits (48–57), upper-case
	''' letters (65–90), lower-case letters (97–122), backspace (8) and 1 (Ctrl+A). Anything else,
	''' such as a space (32) or an underscore (95), is swallowed by setting Handled.
	''' </summary>
	Private Sub txtPasswordKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress, txtUsername.KeyPress
		
		Dim KeyAscii As Integer = Asc(e.KeyChar)
		Select Case KeyAscii
			Case 48 To 57, 65 To 90, 97 To 122, 8, 1
			Case Else
				KeyAscii = 0
		End Select

		If KeyAscii = 0 Then
			e.Handled = True
		Else
			e.Handled = False
		End If
	End Sub
	
	Private Sub btnSetAccessClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetAccess.Click
		Dim frmAccessLevel As New frmVelvidexUserAccess(mintUserId)
		On Error GoTo ErrorTag

		frmAccessLevel.ShowDialog()

        frmAccessLevel.Dispose()
        frmAccessLevel = Nothing

		Exit Sub
		
ErrorTag: 
		ExceptionHandler()
		
	End Sub
	
	Private Sub btnViewPersonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewPerson.Click
		
		Dim frmPersonnel As New frmPersonnelDetails

        On Error GoTo ErrorTag
        ' The personnel form opens at a fixed screen position rather than relative to this form.
        frmPersonnel.Location = New System.Drawing.Point(250, 220)
        frmPersonnel.PopulateData(mintUserId)
        frmPersonnel.ShowDialog()
        frmPersonnel.Dispose()
        frmPersonnel = Nothing

		Exit Sub
		
ErrorTag: 
		ExceptionHandler()
		
	End Sub
	
	Private Sub chkRestrictedCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRestricted.CheckedChanged
		btnSetAccess.Enabled = chkRestricted.Checked
	End Sub
	
	''' <summary>
	''' This event fires only for user selections, which is why PopulateData applies the same admin
	''' rule itself.
	''' </summary>
	Private Sub cboAccessLevelSelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAccessLevel.SelectionChangeCommitted
		
		'Velvidex doesn't allow access to be set but will for all fields for account types other than admin
		
		If cboAccessLevel.SelectedValue = 0 Then
			chkRestricted.Checked = False
			chkRestricted.Enabled = False
			btnSetAccess.Enabled = False
		Else
			chkRestricted.Enabled = True
		End If
	End Sub
	
	Private Sub chkDisabled_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisabled.Click
		' Click fires after the checkbox has toggled, so Checked = False means the user is
		' enabling the account. It is blocked when current users reach the licence plus one and a
		' licence is set. For example, with a licence of 10, current 11 is refused and current 10
		' is allowed. A licence of 0 applies no limit.
		If chkDisabled.Checked = False AndAlso (mintCurrentUsers >= mintLicenceUsers + 1 And mintLicenceUsers <> 0) Then 
			Dim sMessage As String = "Cannot enable user as this will exceed your current user license quota."
			sMessage = sMessage & vbNewLine & "Current license covers " & mintLicenceUsers.ToString & " active users."
			MsgBox(sMessage, MsgBoxStyle.Exclamation, mstrMessageCaption)
			chkDisabled.Checked = True
			Exit Sub
		End If
	End Sub
End Class
