' Shows a dialog that lists every personnel record, sorted by surname then forenames, lets the
' user pick one, and can add or edit records through a details form. The constructor fills the
' list view, OnLoad then preselects the row whose id matches DefaultPersonnelId, and OK or
' double-click copies the chosen row's columns into the form's fields. The caller reads those
' fields through the properties after the dialog closes. ChangePersonnel tells the caller whether
' a pick or an edit happened.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Public Class frmPersonnelSelect

#Region "Declarations"
	''' <summary>
	''' Set True by OK, by a double-click pick, by a saved edit or by a saved add, and set False by
	''' Cancel.
	''' </summary>
	Dim mbChangePersonnel As Boolean
	''' <summary>
	''' When True, a double-click opens the details editor for the row instead of picking it and
	''' closing.
	''' </summary>
	Dim mbPersonnelModule As Boolean = False
	''' <summary>
	''' Zero means no preselection in OnLoad.
	''' </summary>
	Dim mintDefaultId As Integer
    ''' <summary>
    ''' Parsed from the chosen row's Tag, with 0 when the Tag is not numeric.
    ''' </summary>
    Dim mintPersonnelId As Integer
    Dim mstrPersonnelName As String
    Dim mstrPersonnelDept As String
    Dim mstrPersonnelAddress As String
    Dim mstrPersonnelEmail As String
    Dim mstrPersonnelFax As String
    Dim mstrPersonnelMobile As String
    Dim mstrPersonnelTelOffice As String
    Dim mstrPersonnelTelHome As String
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The list is filled here, so it already holds rows when OnLoad preselects the default.
        RetrievePersonnel()

    End Sub

#Region "Properties"

    Public Property PersonnelId() As Integer
        Get
            Return mintPersonnelId
        End Get
        Set(ByVal Value As Integer)
            mintPersonnelId = Value
        End Set
    End Property

    Public Property PersonnelName() As String
        Get
            Return mstrPersonnelName
        End Get
        Set(ByVal Value As String)
            mstrPersonnelName = Value
        End Set
    End Property

    Public Property PersonnelAddress() As String
        Get
            Return mstrPersonnelAddress
        End Get
        Set(ByVal Value As String)
            mstrPersonnelAddress = Value
        End Set
    End Property

    Public Property PersonnelTelOffice() As String
        Get
            Return mstrPersonnelTelOffice
        End Get
        Set(ByVal Value As String)
            mstrPersonnelTelOffice = Value
        End Set
    End Property

    Public Property PersonnelTelHome() As String
        Get
            Return mstrPersonnelTelHome
        End Get
        Set(ByVal Value As String)
            mstrPersonnelTelHome = Value
        End Set
    End Property

    Public Property PersonnelFax() As String
        Get
            Return mstrPersonnelFax
        End Get
        Set(ByVal Value As String)
            mstrPersonnelFax = Value
        End Set
    End Property


    Public Property PersonnelMobile() As String
        Get
            Return mstrPersonnelMobile
        End Get
        Set(ByVal Value As String)
            mstrPersonnelMobile = Value
        End Set
    End Property

    Public Property PersonnelEmail() As String
        Get
            Return mstrPersonnelEmail
        End Get
        Set(ByVal Value As String)
            mstrPersonnelEmail = Value
        End Set
    End Property

    Public Property PersonnelDept() As String
        Get
            Return mstrPersonnelDept
        End Get
        Set(ByVal Value As String)
            mstrPersonnelDept = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the dialog is shown to change what a double-click does.
    ''' </summary>
    Public Property PersonnelModuleCall() As Boolean
        Get
            Return mbPersonnelModule
        End Get
        Set(ByVal Value As Boolean)
            mbPersonnelModule = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only in OnLoad, so it has to be assigned between New and showing the form.
    ''' </summary>
    Public Property DefaultPersonnelId() As Integer
        Get
            Return mintDefaultId
        End Get
        Set(ByVal Value As Integer)
            mintDefaultId = Value
        End Set
    End Property

    Public Property ChangePersonnel() As Boolean
        Get
            Return mbChangePersonnel
        End Get
        Set(ByVal Value As Boolean)
            mbChangePersonnel = Value
        End Set
    End Property

#End Region

	''' <summary>
	''' Closes without changing ChangePersonnel when the list is empty or nothing is selected.
	''' </summary>
	Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

		Dim intIndex As Integer
		Dim lvwSelectItem As ListViewItem

		If lvwPersonnelSelect.Items.Count = 0 Then
			Close()
			Exit Sub
		End If

		If lvwPersonnelSelect.SelectedItems.Count = 0 Then
			Close()
			Exit Sub
		End If

		' Only the first selected item is used.
		lvwSelectItem = lvwPersonnelSelect.SelectedItems.Item(0)
        mstrPersonnelName = lvwSelectItem.Text
        ' A Tag of "42" gives 42, and an empty or non-numeric Tag gives 0.
        mintPersonnelId = CInt(IIf(IsNumeric(lvwSelectItem.Tag), lvwSelectItem.Tag, 0))
        ' Column order follows PopulateSearchList: 1 department, 4 office phone, 5 mobile, 6
        ' email, 7 fax, 8 home phone, 9 address. Company (2) and the External/Internal column (3)
        ' are not copied out.
        mstrPersonnelDept = lvwSelectItem.SubItems(1).Text
        mstrPersonnelTelOffice = lvwSelectItem.SubItems(4).Text
        mstrPersonnelMobile = lvwSelectItem.SubItems(5).Text
        mstrPersonnelEmail = lvwSelectItem.SubItems(6).Text
        mstrPersonnelFax = lvwSelectItem.SubItems(7).Text
        mstrPersonnelTelHome = lvwSelectItem.SubItems(8).Text
        mstrPersonnelAddress = lvwSelectItem.SubItems(9).Text
		ChangePersonnel = True

		Close()

	End Sub

	''' <summary>
	''' Name and department are blanked only when no id has been set. The other contact fields keep
	''' whatever values they already held.
	''' </summary>
	Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

		If mintPersonnelId = 0 Then
			mstrPersonnelName = ""
			mstrPersonnelDept = ""
		End If
		ChangePersonnel = False
		Close()

	End Sub

    ''' <summary>
    ''' Shows a wait cursor while loading and restores the default cursor afterwards.
    ''' </summary>
    Private Function RetrievePersonnel()

        Cursor.Current = Cursors.WaitCursor

        ' PopulateSearchList returns False only after an error, so this message does not appear
        ' for an empty table.
        If Not PopulateSearchList(lvwPersonnelSelect) Then
            MsgBox("No Personnels were retrieved.", MsgBoxStyle.Information, "WelleRio")
        End If
        ' With 14 or more rows, the office-phone and mobile columns get fixed widths. With 13 rows
        ' or fewer, the designer widths stay.
        If lvwPersonnelSelect.Items.Count > 13 Then
            lvwPersonnelSelect.Columns(4).Width = 78
            lvwPersonnelSelect.Columns(5).Width = 84
        End If

        Cursor.Current = Cursors.Default

    End Function

	Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

		' Runs the base Load handling before the preselection.
		MyBase.OnLoad(e)

		Dim lvwItem As ListViewItem
		Dim intSelectItem As Integer = 0

		' Both conditions are evaluated, because And does not short-circuit. The empty-list check
		' guards the indexing below.
		If mintDefaultId <> 0 And lvwPersonnelSelect.Items.Count > 0 Then
			For Each lvwItem In lvwPersonnelSelect.Items
				' Tag holds the id as text. With Option Strict Off, it is converted for comparison
				' with the integer.
				If lvwItem.Tag = mintDefaultId Then
					intSelectItem = lvwItem.Index
					Exit For
				End If
			Next lvwItem
			' If no row matches, intSelectItem stays 0, so the first row is selected.
			lvwPersonnelSelect.Items(intSelectItem).Selected = True
			lvwPersonnelSelect.Items(intSelectItem).EnsureVisible()
		End If

	End Sub

	''' <summary>
	''' On an empty list the dialog just closes. Otherwise the selected row is either edited or
	''' picked, the same way as OK.
	''' </summary>
	Private Sub lvwPersonnelSelectDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwPersonnelSelect.DoubleClick

		If lvwPersonnelSelect.Items.Count = 0 Then
			Close()
			Exit Sub
		End If

        ' In module mode the dialog stays open after the edit.
        If mbPersonnelModule Then
			PersonnelEdit()
		Else
			Dim lvwSelectItem As ListViewItem

			lvwSelectItem = lvwPersonnelSelect.SelectedItems.Item(0)
            mstrPersonnelName = lvwSelectItem.Text
            mintPersonnelId = CInt(IIf(IsNumeric(lvwSelectItem.Tag), lvwSelectItem.Tag, 0))
            mstrPersonnelDept = lvwSelectItem.SubItems(1).Text
            mstrPersonnelTelOffice = lvwSelectItem.SubItems(4).Text
            mstrPersonnelMobile = lvwSelectItem.SubItems(5).Text
            mstrPersonnelEmail = lvwSelectItem.SubItems(6).Text
            mstrPersonnelFax = lvwSelectItem.SubItems(7).Text
            mstrPersonnelTelHome = lvwSelectItem.SubItems(8).Text
            mstrPersonnelAddress = lvwSelectItem.SubItems(9).Text
			ChangePersonnel = True

			Close()
		End If

	End Sub

    Private Sub lvwPersonnelSelectColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwPersonnelSelect.ColumnClick
        Dim blnSort As Boolean
        ' blnSort starts as False and is passed along with the clicked column index.
        ColumnClick(lvwPersonnelSelect, e.Column, blnSort, 0)
    End Sub

    ''' <summary>
    ''' Appends one row per record to lvwSelect with the display name as text and the id in Tag. It
    ''' then selects the first row, or disables the edit button when there are no rows. It does not
    ''' clear existing items, so calling it twice would duplicate rows.
    ''' </summary>
    Public Function PopulateSearchList(ByVal lvwSelect As ListView, Optional ByVal strSQLWhereClause As String = "") As Boolean
        ' Any runtime error jumps to LocalError, leaving whatever rows were already added.
        On Error GoTo LocalError

        Dim sSQL As String
        Dim rsTemp As DataSet
        Dim iDataRow As DataRow
        Dim itmX As ListViewItem

        Dim strPersonForename As String
        Dim strPersonSurname As String
        Dim strPersonName As String
        Dim strPersonId As String

        rsTemp = New DataSet

        ' Sorting in SQL gives the initial display order by surname, then forenames.
        sSQL = "SELECT * FROM mntPersonnel "
        sSQL = sSQL & " ORDER BY mntPersonSurname, mntPersonForenames"

        GetDataSet(rsTemp, sSQL, Velvidex.SelectionType.None)

        If Not rsTemp Is Nothing Then
            If rsTemp.Tables.Count > 0 Then
                For Each iDataRow In rsTemp.Tables(0).Rows
                    strPersonId = iDataRow.Item("mntPersonId").ToString
                    strPersonSurname = iDataRow.Item("mntPersonSurname").ToString
                    strPersonForename = iDataRow.Item("mntPersonForenames").ToString
                    strPersonName = strPersonSurname
                    ' For example, surname "Brown" and forenames "Sam" give "Brown, Sam". Blank
                    ' forenames give just "Brown".
                    If Trim(strPersonForename) <> "" Then
                        strPersonName = strPersonName & ", " & strPersonForename
                    End If
                    With lvwSelect
                        itmX = Nothing
                        itmX = New ListViewItem(strPersonName)
                        ' The id is kept as text. Callers parse it back with IsNumeric and CInt.
                        itmX.Tag = strPersonId
                        itmX.SubItems.Add(iDataRow.Item("mntPersonDepartment").ToString)
                        itmX.SubItems.Add(iDataRow.Item("mntPersonCompany").ToString)
                        ' Only the text "1" shows External. "0", an empty value or a null shows
                        ' Internal.
                        itmX.SubItems.Add(CStr(IIf(iDataRow.Item("mntPersonExternal").ToString = "1", "External", "Internal")))
                        itmX.SubItems.Add(iDataRow.Item("mntPersonTelOffice").ToString)
                        itmX.SubItems.Add(iDataRow.Item("mntPersonMobile").ToString)
                        itmX.SubItems.Add(iDataRow.Item("mntPersonEmail").ToString)
                        itmX.SubItems.Add(iDataRow.Item("mntPersonFax").ToString)
                        itmX.SubItems.Add(iDataRow.Item("mntPersonTelHome").ToString)
                        itmX.SubItems.Add(iDataRow.Item("mntPersonAddress").ToString)
                        .Items.Add(itmX)
                    End With
                Next
            End If
        End If

        If lvwSelect.Items.Count > 0 Then
            lvwSelect.Items(0).Selected = True
            lvwSelect.Items(0).EnsureVisible()
            ' Gives the list view keyboard focus so the arrow keys and Enter act on it at once.
            lvwSelect.Select()
        Else
            ' Editing needs a selected row, so the button is off when no row exists. The add
            ' handler turns it back on.
            btnPersonnelEdit.Enabled = False
        End If

        rsTemp.Dispose()
        rsTemp = Nothing

        ' Returns before the label, so ExceptionHandler runs only after an error.
        Return True

LocalError:
        ExceptionHandler()
        Return False
    End Function

    Private Sub btnPersonnelEditClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersonnelEdit.Click

		Call PersonnelEdit()

	End Sub

	''' <summary>
	''' Opens the details form for the selected row. If the user saved, it rewrites that row's ten
	''' columns in place from the form's controls.
	''' </summary>
	Private Sub PersonnelEdit()

		Dim frmPersonnelDetail As New frmPersonnelDetails

		Dim strPName As String
		Dim strPForename As String
		Dim strPSurname As String
		Dim lvwSelectItem As ListViewItem

		On Error GoTo LocalError

		' With no rows there is nothing to edit, so the button is also disabled.
		If lvwPersonnelSelect.Items.Count = 0 Then
			btnPersonnelEdit.Enabled = False
			Exit Sub
		End If

		lvwSelectItem = lvwPersonnelSelect.SelectedItems.Item(0)
        mstrPersonnelName = lvwSelectItem.Text
        ' The selected row's name and id are stored before editing. The stored name is not
        ' refreshed from the edited text.
        mintPersonnelId = CInt(IIf(IsNumeric(lvwSelectItem.Tag), lvwSelectItem.Tag, 0))
        With frmPersonnelDetail
            .Location = New Point(250, 220)
            ' The details form is loaded by id. The add handler passes 0 instead.
            .PopulateData(mintPersonnelId)
            .ShowDialog()
            ' The row is updated only when the details form reports a change. A cancelled edit
            ' leaves the row as it was.
            If .PersonModified Then
                strPSurname = .txtSurname.Text
                strPForename = .txtForenames.Text
                strPName = strPSurname
                If Trim(strPForename) <> "" Then
                    strPName = strPName & ", " & strPForename
                End If

                ' The name is rebuilt in the same "Surname, Forenames" form that
                ' PopulateSearchList uses.
                lvwSelectItem.Text = strPName
                lvwSelectItem.SubItems(1).Text = .txtDepartment.Text
                lvwSelectItem.SubItems(2).Text = .txtCompany.Text
                lvwSelectItem.SubItems(3).Text = CStr(IIf(.chkExternal.Checked, "External", "Internal"))
                lvwSelectItem.SubItems(4).Text = .txtContactOffice.Text
                lvwSelectItem.SubItems(5).Text = .txtContactMobile.Text
                lvwSelectItem.SubItems(6).Text = .txtContactEmail.Text
                lvwSelectItem.SubItems(7).Text = .txtContactFax.Text
                lvwSelectItem.SubItems(8).Text = .txtContactHome.Text
                lvwSelectItem.SubItems(9).Text = .txtContactAddress.Text

                ' The same ColumnClick call on column 0 is made twice in a row after the row
                ' changes.
                Call ColumnClick(lvwPersonnelSelect, 0, False, 0)
                Call ColumnClick(lvwPersonnelSelect, 0, False, 0)
                ' The dialog stays open. The caller sees the edit through ChangePersonnel.
                ChangePersonnel = True
            End If
        End With
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here
        ' after its controls have been read.
        frmPersonnelDetail.Dispose()
        frmPersonnelDetail = Nothing
        Exit Sub
LocalError:
        ExceptionHandler()
    End Sub

	''' <summary>
	''' Adds a row for a new record when the details form reports a change. This also resets the
	''' stored name and id.
	''' </summary>
	Private Sub btnPersonnelAddClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersonnelAdd.Click

		Dim frmPersonnelDetail As New frmPersonnelDetails

		Dim itmX As ListViewItem
		Dim strPName As String
		Dim strPForename As String
		Dim strPSurname As String

		On Error GoTo LocalError

		mstrPersonnelName = ""
		' Id 0 makes PopulateData open the details form for a new record.
		mintPersonnelId = 0
        With frmPersonnelDetail
            .Location = New Point(250, 220)
            .PopulateData(mintPersonnelId)
            .ShowDialog()
            If .PersonModified Then
                strPSurname = .txtSurname.Text
                strPForename = .txtForenames.Text
                strPName = strPSurname
                If Trim(strPForename) <> "" Then
                    strPName = strPName & ", " & strPForename
                End If
                itmX = Nothing

                itmX = New ListViewItem(strPName)
                ' The new row's Tag comes from the id text box on the details form, so later picks
                ' and edits can parse it like loaded rows.
                itmX.Tag = .txtPersonId.Text
                itmX.SubItems.Add(.txtDepartment.Text)
                itmX.SubItems.Add(.txtCompany.Text)
                itmX.SubItems.Add(CStr(IIf(.chkExternal.Checked, "External", "Internal")))
                itmX.SubItems.Add(.txtContactOffice.Text)
                itmX.SubItems.Add(.txtContactMobile.Text)
                itmX.SubItems.Add(.txtContactEmail.Text)
                itmX.SubItems.Add(.txtContactFax.Text)
                itmX.SubItems.Add(.txtContactHome.Text)
                itmX.SubItems.Add(.txtContactAddress.Text)

                lvwPersonnelSelect.Items.Add(itmX)
                ' This re-enables editing in case the list was empty before and PopulateSearchList
                ' had disabled the button.
                btnPersonnelEdit.Enabled = True
                Call ColumnClick(lvwPersonnelSelect, 0, False, 0)
                Call ColumnClick(lvwPersonnelSelect, 0, False, 0)
            End If
        End With
        frmPersonnelDetail.Dispose()
		frmPersonnelDetail = Nothing
		Exit Sub
LocalError:
		ExceptionHandler()
	End Sub

End Class
