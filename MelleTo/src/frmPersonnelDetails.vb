' Edits one personnel record in a Windows form, using a single CalreTia.Person object for both
' loading and saving. PopulateData must run first. An ID of 0 clears the object for a new record,
' and any other ID retrieves that person and copies its fields into the controls. OK copies the
' controls back onto the same object, calls its Update, rebuilds the cached mntPersonnel table in
' dsReference from the database, and then closes the form. PersonModified tells the caller whether
' that save succeeded, and Cancel resets it to False.
Option Strict Off
Option Explicit On
Public Class frmPersonnelDetails
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' PopulateData and SavePerson share this one instance, so the record retrieved for display is
	''' the object whose fields are overwritten and sent to Update on OK.
	''' </summary>
	Private Person As New CalreTia.Person(mbAccessDatabase, mstrConn)

	Dim mbPersonModified As Boolean = False
	''' <summary>
	''' Set by PopulateData, where 0 means a new record; after a successful save of a new record it
	''' holds the ID taken from the Person object.
	''' </summary>
	Dim mintPersonnelId As Integer

	''' <summary>
	''' Becomes True only after OK saves successfully and False after Cancel; the form sets it but
	''' never reads it.
	''' </summary>
	Public Property PersonModified() As Boolean
        Get
            PersonModified = mbPersonModified
        End Get
        Set(ByVal Value As Boolean)
            mbPersonModified = Value
        End Set
    End Property

	Public Function PopulateData(ByVal PersonnelId As Integer)
		Dim poPerson As CalreTia.Person

		mintPersonnelId = PersonnelId
		txtPersonId.Text = CStr(mintPersonnelId)

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		' An ID of 0 opens the form for a new record: the controls keep whatever they hold, and
		' only the caption changes.
		If mintPersonnelId = 0 Then
			Person.Clear()
			Me.Text = "New Personnel Details"
		Else
			Call Person.Retrieve(mintPersonnelId, False)
			poPerson = Person

			Me.txtSurname.Text = poPerson.PersonSurname.ToString
			Me.txtForenames.Text = poPerson.PersonForenames.ToString
			Me.txtReportInitials.Text = poPerson.PersonReportInitials.ToString
			Me.txtTitle.Text = poPerson.PersonTitle.ToString
			Me.txtJobTitle.Text = poPerson.PersonJobTitle.ToString
			Me.txtNotes.Text = poPerson.PersonNotes.ToString
			Me.chkManagement.Checked = poPerson.PersonManagement
			Me.chkExternal.Checked = poPerson.PersonExternal
			' Loaded although hidden, so that a save keeps a retired person retired.
			Me.chkRetired.Checked = poPerson.PersonRetired
			Me.txtDepartment.Text = poPerson.PersonDepartment.ToString
			Me.txtCompany.Text = poPerson.PersonCompany.ToString
			Me.txtContactOffice.Text = poPerson.PersonTelOffice.ToString
			Me.txtContactHome.Text = poPerson.PersonTelHome.ToString
			Me.txtContactFax.Text = poPerson.PersonFax.ToString
			Me.txtContactMobile.Text = poPerson.PersonMobile.ToString
			Me.txtContactEmail.Text = poPerson.PersonEmail.ToString
			Me.txtContactAddress.Text = poPerson.PersonAddress.ToString
			' Shown with thousands separators and two decimals, e.g. 1234.5 becomes 1,234.50 in a
			' culture that uses comma and period.
			Me.ntxStandardRate.Text = Format(poPerson.PersonInternalRate, "#,##0.00")

			poPerson = Nothing

			' Trim removes the joining space when a name is empty, e.g. empty forenames with
			' surname Smith gives "Smith - Personnel Details".
			Me.Text = Trim(Me.txtForenames.Text & " " & Me.txtSurname.Text) & " - Personnel Details"

			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

		End If

	End Function

	Private Sub chkExternalCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExternal.CheckedChanged
        Me.txtCompany.Enabled = chkExternal.Checked
    End Sub
	
	
	Private Sub btnOKClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The form closes whether or not the save succeeded, so PersonModified is the only way for
        ' the caller to tell which happened.
        If Not SavePerson() Then
            MsgBox("Personnel details could not be updated.", MsgBoxStyle.Critical, "WelleRio")
        Else
            mbPersonModified = True
        End If
        Me.Close()
    End Sub

	Private Function SavePerson()
		' Saves the personnel record
		' Returns TRUE if the record is saved succesfully
		' otherwise returns FALSE

		On Error GoTo LocalErr

        Dim mbNewRecord As Boolean
        Dim poPerson As CalreTia.Person

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		poPerson = Person

		poPerson.PersonAddress = Me.txtContactAddress.Text
		poPerson.PersonCompany = Me.txtCompany.Text
		poPerson.PersonDepartment = Me.txtDepartment.Text
		poPerson.PersonEmail = Me.txtContactEmail.Text
		poPerson.PersonExternal = Me.chkExternal.Checked
		poPerson.PersonFax = Me.txtContactFax.Text
		poPerson.PersonForenames = Me.txtForenames.Text
		poPerson.PersonJobTitle = Me.txtJobTitle.Text
		poPerson.PersonManagement = Me.chkManagement.Checked
		poPerson.PersonMobile = Me.txtContactMobile.Text
		poPerson.PersonNotes = Me.txtNotes.Text
		poPerson.PersonReportInitials = Me.txtReportInitials.Text
		poPerson.PersonRetired = Me.chkRetired.Checked
		poPerson.PersonSurname = Me.txtSurname.Text
		poPerson.PersonTelHome = Me.txtContactHome.Text
		poPerson.PersonTelOffice = Me.txtContactOffice.Text
		poPerson.PersonTitle = Me.txtTitle.Text
		' An empty rate box stores 0. Other text is converted implicitly because Option Strict is
		' off, and text that cannot convert raises an error that ends in LocalErr with a False
		' result.
		poPerson.PersonInternalRate = IIf(Me.ntxStandardRate.Text = "", 0, Me.ntxStandardRate.Text)
		poPerson.PersonModifiedBy = CInt(VelvidexUser.UserID)

		' The new-record flag comes from the object's own PersonId, while Update is still passed
		' mintPersonnelId.
		If poPerson.PersonId = 0 Then
			mbNewRecord = True
		End If

		If Not poPerson.Update(mintPersonnelId, mbNewRecord) Then
			MsgBox("Could not update personnel details.", MsgBoxStyle.Critical, "WelleRio")
			SavePerson = False
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			Exit Function
		Else
			' For a new record, the ID is taken from the Person object after Update so that
			' txtPersonId shows it.
			If mintPersonnelId = 0 Then mintPersonnelId = poPerson.PersonId
			Me.txtPersonId.Text = CStr(mintPersonnelId)
		End If
		poPerson = Nothing

		' Runs only after a successful Update, and its result does not change what SavePerson
		' returns.
		Call RefreshCurrentDataset()

		SavePerson = True

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

		Exit Function
LocalErr:
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		' Resume clears the error before reaching the shared exit that returns False.
		Resume LeaveFunction
LeaveFunction:
		SavePerson = False

	End Function

	
	Private Sub btnCancelClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		
		mbPersonModified = False
	End Sub

    
    Private Function RefreshCurrentDataset() As Boolean
        ' This function refreshes the mntPersonnel data table in the
        ' reference dataset with the current personnel data
        ' It is called when a personnel record is added or updated.
        ' It returns TRUE if successful, else FALSE

        On Error GoTo LocalErr

        Dim odtPersonnel As DataTable
        Dim odRow As DataRow
        Dim strSQL As String
        Dim odtPersonnelRefresh As DataTable
        Dim odRowRefresh As DataRow

        ' The cached table has the columns ID, Desc, Rate, Email and Initials, which are filled
        ' from the database columns below.
        odtPersonnel = dsReference.Tables("mntPersonnel")
        ' Cached rows are cleared and rebuilt from every mntPersonnel row, not just the edited
        ' one, and only once the query has read them.
        ' Put the current data into the datatable
        strSQL = "SELECT * FROM mntPersonnel"
        odtPersonnelRefresh = Nothing
        odtPersonnelRefresh = New DataTable
        If Not VelvidexUtilities.GetDataTableGeneral(odtPersonnelRefresh, strSQL) Then Return False
        odtPersonnel.Rows.Clear()

        For Each odRowRefresh In odtPersonnelRefresh.Rows
            odRow = odtPersonnel.NewRow

            odRow("ID") = odRowRefresh("mntPersonID").ToString()
            ' Desc is "Surname, Forenames", e.g. Smith and Jo give "Smith, Jo".
            odRow("Desc") = odRowRefresh("mntPersonSurname").ToString() & ", " & odRowRefresh("mntPersonForenames").ToString()
            ' Rate falls back to 0 when the stored value is not numeric, including a null, whose
            ' ToString is empty so that IsNumeric returns False.
            odRow("Rate") = IIf(IsNumeric(odRowRefresh("mntPersonInternalRate").ToString()), odRowRefresh("mntPersonInternalRate").ToString(), 0)
            odRow("Email") = odRowRefresh("mntPersonEmail").ToString()
            'NB* This is a valid field name - do not change.
            odRow("Initials") = odRowRefresh("mntPersonReportInitials").ToString()
            odtPersonnel.Rows.Add(odRow)
        Next

        RefreshCurrentDataset = True
        Exit Function

LocalErr:
        ' Any error while reading or rebuilding the table shows this message, and the function
        ' returns False.
        Call MsgBox("An error has occurred updating current personnel table.", MsgBoxStyle.Critical, "WelleRio")
        Resume LeaveFunction

LeaveFunction:
        Return False

    End Function
End Class
