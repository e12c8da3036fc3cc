' Edits one personnel record in a Windows form, moving values between its controls and a single
' Person object. A caller passes an id to PopulateData: zero starts a blank record, and any other
' value loads the stored record into the controls. OK copies every control back into Person
' through SavePerson, which calls Update and, for a new record, takes the id that Person then
' holds. PersonModified records the outcome for a caller: true after a successful save and false
' after Cancel.
Option Strict Off
Option Explicit On 

Public Class frmPersonnelDetails
#Region " Class Scope Declarations "

    ''' <summary>
    ''' One Person instance serves the whole form, so values loaded by Retrieve stay in it until
    ''' SavePerson overwrites them.
    ''' </summary>
    Private Person As New Person(Velvidex.mbAccessDatabase, Velvidex.mstrConn)
	' Changes have been made to the resource
	Private mbPersonModified As Boolean = False
	Private mintPersonnelId As Integer

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Properties "

	''' <summary>
	''' Exposes the flag that the OK and Cancel handlers set.
	''' </summary>
	Public Property PersonModified() As Boolean
		Get
			PersonModified = mbPersonModified
		End Get
		Set(ByVal Value As Boolean)
			mbPersonModified = Value
		End Set
	End Property

#End Region
	''' <summary>
	''' The id is kept in mintPersonnelId so that SavePerson later knows whether to insert or
	''' update.
	''' </summary>
	Public Function PopulateData(ByVal PersonnelId As Integer)

		mintPersonnelId = PersonnelId
		txtPersonId.Text = mintPersonnelId.ToString
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		If mintPersonnelId = 0 Then
			' This is a new resource
			Person.Clear()
			' Set the new screen title
            Me.Text = "New Personnel Details"

		Else

			' Get the Resource details
            Person.Retrieve(mintPersonnelId, False)

			' Must set the screen name once the details have been obtained and populated
            With Person
                txtSurname.Text = .PersonSurname.ToString
                txtForenames.Text = .PersonForenames.ToString
                txtReportInitials.Text = .PersonReportInitials.ToString
                txtTitle.Text = .PersonTitle.ToString
                txtJobTitle.Text = .PersonJobTitle.ToString
                txtNotes.Text = .PersonNotes.ToString
                ' Setting Checked raises CheckedChanged when the value changes, so the company
                ' box's enabled state follows the loaded External value.
                chkManagement.Checked = .PersonManagement
                chkExternal.Checked = .PersonExternal
                chkRetired.Checked = .PersonRetired
                txtDepartment.Text = .PersonDepartment.ToString
                txtCompany.Text = .PersonCompany.ToString
                txtContactOffice.Text = .PersonTelOffice.ToString
                txtContactHome.Text = .PersonTelHome.ToString
                txtContactFax.Text = .PersonFax.ToString
                txtContactMobile.Text = .PersonMobile.ToString
                txtContactEmail.Text = .PersonEmail.ToString
                txtContactAddress.Text = .PersonAddress.ToString
                ' Shows the rate with grouping and two decimals, for example 1234.5 becomes
                ' "1,234.50".
                ntxStandardRate.Text = Format(.PersonInternalRate, "#,##0.00")
            End With
            ' Set the new screen title
            Me.Text = Trim(txtForenames.Text & " " & txtSurname.Text) & " - Personnel Details"

            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

    End Function
    Private Sub chkExternalCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExternal.CheckedChanged
        ' The company can only be edited while the person is marked external.
        txtCompany.Enabled = chkExternal.Checked
    End Sub
    Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The form closes whether or not the save succeeded, and the flag is left unchanged on
        ' failure.
        If Not SavePerson() Then
            MsgBox("Personnel details could not be updated.", MsgBoxStyle.Critical, Velvidex.mstrMessageCaption)

        Else
            mbPersonModified = True

        End If

        Me.Close()

    End Sub
    Private Function SavePerson()

        ' Any runtime error while copying values or updating jumps to SavePerson_ERR, which resets
        ' the cursor and returns False.
        On Error GoTo SavePerson_ERR

        Dim blnNew As Boolean

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        With Person

            .PersonAddress = txtContactAddress.Text
            .PersonCompany = txtCompany.Text
            .PersonDepartment = txtDepartment.Text
            .PersonEmail = txtContactEmail.Text
            .PersonExternal = chkExternal.Checked
            .PersonFax = txtContactFax.Text
            .PersonForenames = txtForenames.Text
            .PersonJobTitle = txtJobTitle.Text
            .PersonManagement = chkManagement.Checked
            .PersonMobile = txtContactMobile.Text
            .PersonNotes = txtNotes.Text
            .PersonReportInitials = txtReportInitials.Text
            ' Retired is hidden, so it saves back the value that was loaded.
            .PersonRetired = chkRetired.Checked
            .PersonSurname = txtSurname.Text
            .PersonTelHome = txtContactHome.Text
            .PersonTelOffice = txtContactOffice.Text
            .PersonTitle = txtTitle.Text
            ' An empty box is saved as 0; any other text is converted implicitly, since Option
            ' Strict is off.
            .PersonInternalRate = IIf(ntxStandardRate.Text = "", 0, ntxStandardRate.Text)
            .PersonModifiedBy = Velvidex.VelvidexUser.UserID

            ' A PersonId of zero means the record has not been stored yet, so Update is asked to
            ' insert it.
            If .PersonId = 0 Then
                blnNew = True
            End If

            If Not .Update(mintPersonnelId, blnNew) Then
                MsgBox("Could not update personnel details.", MsgBoxStyle.Critical, Velvidex.mstrMessageCaption)
                SavePerson = False

                Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Function
            Else
                ' Update successful
                If mintPersonnelId = 0 Then
                    ' For a new record, the id is taken from Person after the update, so the id
                    ' box shows the stored id.
                    mintPersonnelId = .PersonId
                End If
                txtPersonId.Text = mintPersonnelId.ToString
            End If

        End With

        SavePerson = True

        Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Function

SavePerson_ERR:
        ' Error!
        Cursor.Current = System.Windows.Forms.Cursors.Default
        SavePerson = False
        Exit Function

    End Function

    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel clears the flag so that a caller sees no change, even after an earlier successful
        ' save.
        mbPersonModified = False
    End Sub
End Class
