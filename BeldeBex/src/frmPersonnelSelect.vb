''' <summary>
''' Lists personnel records from the database in a list view and lets the user choose one, add a new
''' one or edit the selected one through a frmPersonnelDetails dialog. The constructor fills the
''' list at once, and OnLoad later preselects the row whose Tag equals DefaultPersonnelId, so
''' callers set that property after construction but before showing the form. OK or double-click
''' copies the chosen row's columns into private fields and sets ChangePersonnel True, unless
''' CheckIfUserExists finds the id among user accounts. PersonnelModuleCall makes double-click edit
''' instead of choose, and callers read the Personnel* properties once the form has closed.
''' </summary>
Public Class frmPersonnelSelect

    ''' <summary>
    ''' Set True when a row is chosen or an edit is saved, and False on Cancel; callers use it to
    ''' know whether the Personnel* properties hold a new choice.
    ''' </summary>
    Private mbChangePersonnel As Boolean
    Private mbPersonnelModule As Boolean = False
    ''' <summary>
    ''' Id of the row to preselect in OnLoad; 0 leaves the first row, which PopulateSearchList
    ''' selects.
    ''' </summary>
    Private mintDefaultId As Integer
    ''' <summary>
    ''' Parsed from the chosen row's Tag, so it is 0 when the Tag is not numeric or after Add has
    ''' started.
    ''' </summary>
    Private mintPersonnelId As Integer
    Private mstrPersonnelName As String
    Private mstrPersonnelDept As String
    Private mstrPersonnelAddress As String
    Private mstrPersonnelEmail As String
    Private mstrPersonnelFax As String
    Private mstrPersonnelMobile As String
    Private mstrPersonnelTelOffice As String
    Private mstrPersonnelTelHome As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The list is filled before OnLoad runs, so OnLoad can look up DefaultPersonnelId among
        ' loaded rows.
        RetrievePersonnel()

    End Sub

#Region " Public Property sub-routines "

    ''' <summary>
    ''' Like the other properties here, the setter only stores the value and does not change the
    ''' list selection.
    ''' </summary>
    Public Property PersonnelId() As Integer
        Get
            PersonnelId = mintPersonnelId
        End Get
        Set(ByVal Value As Integer)
            mintPersonnelId = Value
        End Set
    End Property

    Public Property PersonnelName() As String
        Get
            PersonnelName = mstrPersonnelName
        End Get
        Set(ByVal Value As String)
            mstrPersonnelName = Value
        End Set
    End Property

    Public Property PersonnelAddress() As String
        Get
            PersonnelAddress = mstrPersonnelAddress
        End Get
        Set(ByVal Value As String)
            mstrPersonnelAddress = Value
        End Set
    End Property

    Public Property PersonnelTelOffice() As String
        Get
            PersonnelTelOffice = mstrPersonnelTelOffice
        End Get
        Set(ByVal Value As String)
            mstrPersonnelTelOffice = Value
        End Set
    End Property

    Public Property PersonnelTelHome() As String
        Get
            PersonnelTelHome = mstrPersonnelTelHome
        End Get
        Set(ByVal Value As String)
            mstrPersonnelTelHome = Value
        End Set
    End Property

    Public Property PersonnelFax() As String
        Get
            PersonnelFax = mstrPersonnelFax
        End Get
        Set(ByVal Value As String)
            mstrPersonnelFax = Value
        End Set
    End Property

    Public Property PersonnelMobile() As String
        Get
            PersonnelMobile = mstrPersonnelMobile
        End Get
        Set(ByVal Value As String)
            mstrPersonnelMobile = Value
        End Set
    End Property

    Public Property PersonnelEmail() As String
        Get
            PersonnelEmail = mstrPersonnelEmail
        End Get
        Set(ByVal Value As String)
            mstrPersonnelEmail = Value
        End Set
    End Property

    Public Property PersonnelDept() As String
        Get
            PersonnelDept = mstrPersonnelDept
        End Get
        Set(ByVal Value As String)
            mstrPersonnelDept = Value
        End Set
    End Property

    Public Property PersonnelModuleCall() As Boolean
        Get
            PersonnelModuleCall = mbPersonnelModule
        End Get
        Set(ByVal Value As Boolean)
            mbPersonnelModule = Value
        End Set
    End Property

    Public Property DefaultPersonnelId() As Integer
        Get
            DefaultPersonnelId = mintDefaultId
        End Get
        Set(ByVal Value As Integer)
            mintDefaultId = Value
        End Set
    End Property

    Public Property ChangePersonnel() As Boolean
        Get
            ChangePersonnel = mbChangePersonnel
        End Get
        Set(ByVal Value As Boolean)
            mbChangePersonnel = Value
        End Set
    End Property

#End Region

    Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim lvwItem As ListViewItem
        Dim intCount As Integer = 0

        ' An empty list closes the form without touching ChangePersonnel, so the caller sees its
        ' earlier value.
        If lvwPersonnelSelect.Items.Count = 0 Then
            Me.Close()
            Exit Sub
        End If

        If lvwPersonnelSelect.SelectedItems.Count = 0 Then
            MsgBox("A personnel record has not been selected.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, Velvidex.mstrMessageCaption)
            btnCancel.Focus()
            Exit Sub
        End If

        ' Only the first selected item is read.
        lvwItem = lvwPersonnelSelect.SelectedItems(0)

        mstrPersonnelName = lvwItem.Text
        ' The Tag holds id text from mntPersonId or from the add dialog; for example Tag "42"
        ' gives 42, and non-numeric text gives 0.
        mintPersonnelId = CInt(IIf(IsNumeric(lvwItem.Tag), lvwItem.Tag, 0))

        ' On this early exit the name and id already hold the rejected row, while the other fields
        ' and ChangePersonnel keep their earlier values.
        If CheckIfUserExists(mintPersonnelId) Then
            MsgBox("A user account has already been configured for this personnel record.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, Velvidex.mstrMessageCaption)
            Exit Sub
        End If

        ' Subitem indexes follow the column order built in PopulateSearchList: 1 department, 4
        ' office phone, 5 mobile, 6 email, 7 fax, 8 home phone, 9 address; company (2) and
        ' External/Internal (3) are not copied.
        mstrPersonnelDept = lvwItem.SubItems(1).Text
        mstrPersonnelTelOffice = lvwItem.SubItems(4).Text
        mstrPersonnelMobile = lvwItem.SubItems(5).Text
        mstrPersonnelEmail = lvwItem.SubItems(6).Text
        mstrPersonnelFax = lvwItem.SubItems(7).Text
        mstrPersonnelTelHome = lvwItem.SubItems(8).Text
        mstrPersonnelAddress = lvwItem.SubItems(9).Text

        ChangePersonnel = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Loads every id from mntUser and compares each one as text with the person id, so a stored
    ''' "42" matches 42.
    ''' </summary>
    Private Function CheckIfUserExists(ByVal intPersonId As Integer) As Boolean

        Dim datData As DataSet
        Dim strSQL As String
        Dim datRow As DataRow

        On Error GoTo ErrorTrap

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        strSQL = "SELECT mntUserId FROM mntUser"
        GetDataSet(datData, strSQL)

        If Not datData Is Nothing Then
            If datData.Tables.Count > 0 Then
                For Each datRow In datData.Tables(0).Rows
                    If datRow.Item("mntUserId").ToString = intPersonId.ToString Then
                        Return True
                    End If
                Next
            End If
        End If

CheckIfUserExists_Exit:

        ' Reached when no id matched or no data came back, since a match returns True straight
        ' from the loop.
        CheckIfUserExists = False
        Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Function

ErrorTrap:

        ' After an error the function's result stays at its default False, so callers treat a
        ' failed check as no existing account.
        MsgBox("An error occurred checking existing user details.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, Velvidex.mstrMessageCaption)
        Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Function

    End Function

    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Name and department are cleared only while no id has been taken; if an earlier step set
        ' an id, every field keeps its value, so callers should test ChangePersonnel.
        If mintPersonnelId = 0 Then
            mstrPersonnelName = ""
            mstrPersonnelDept = ""
        End If

        ChangePersonnel = False
        Me.Close()

    End Sub

    Private Function RetrievePersonnel()

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' PopulateSearchList returns False only through its error path; an empty table still
        ' returns True, so this message appears after an error rather than for zero rows.
        If Not PopulateSearchList(lvwPersonnelSelect) Then
            MsgBox("No Personnels were retrieved.", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, Velvidex.mstrMessageCaption)
        End If

        ' With more than 13 rows the office phone and mobile columns (indexes 4 and 5) get fixed
        ' widths.
        If lvwPersonnelSelect.Items.Count > 13 Then
            lvwPersonnelSelect.Columns(4).Width = 78
            lvwPersonnelSelect.Columns(5).Width = 84
        End If

        Cursor.Current = System.Windows.Forms.Cursors.Default

    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        Dim lvwItem As ListViewItem
        Dim intCount As Integer = 0

        ' The base call raises the Load event before the default row is chosen.
        MyBase.OnLoad(e)

        If mintDefaultId <> 0 And lvwPersonnelSelect.Items.Count > 0 Then
            For Each lvwItem In lvwPersonnelSelect.Items
                ' Tag is a string and mintDefaultId an Integer, so the comparison converts between
                ' them; Tag "42" equals 42.
                If lvwItem.Tag = mintDefaultId Then
                    intCount = lvwItem.Index
                    Exit For
                End If
            Next
            ' If no row matches, intCount stays 0 and the first row is selected and scrolled into
            ' view.
            lvwPersonnelSelect.Items(intCount).Selected = True
            lvwPersonnelSelect.Items(intCount).EnsureVisible()
        End If

    End Sub

    Private Sub lvwPersonnelSelectDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwPersonnelSelect.DoubleClick

        Dim lvwItem As ListViewItem

        If lvwPersonnelSelect.Items.Count = 0 Then
            Me.Close()
            Exit Sub
        End If

        ' With PersonnelModuleCall set, double-click opens the edit dialog and the form stays
        ' open.
        If mbPersonnelModule Then
            PersonnelEdit()
        Else
            ' These steps repeat btnOKClick apart from its check for an empty selection; keep the
            ' two in step if the columns change.
            lvwItem = lvwPersonnelSelect.SelectedItems(0)

            mstrPersonnelName = lvwItem.Text
            mintPersonnelId = CInt(IIf(IsNumeric(lvwItem.Tag), lvwItem.Tag, 0))

            If CheckIfUserExists(mintPersonnelId) Then
                MsgBox("A user account has already been configured for this personnel record.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, Velvidex.mstrMessageCaption)
                Exit Sub
            End If

            mstrPersonnelDept = lvwItem.SubItems(1).Text
            mstrPersonnelTelOffice = lvwItem.SubItems(4).Text
            mstrPersonnelMobile = lvwItem.SubItems(5).Text
            mstrPersonnelEmail = lvwItem.SubItems(6).Text
            mstrPersonnelFax = lvwItem.SubItems(7).Text
            mstrPersonnelTelHome = lvwItem.SubItems(8).Text
            mstrPersonnelAddress = lvwItem.SubItems(9).Text

            ChangePersonnel = True
            Me.Close()
        End If

    End Sub

    Private Sub lvwPersonnelSelectColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwPersonnelSelect.ColumnClick

        Dim blnDescToASC As Boolean

        ' The flag is declared fresh on each click, so ColumnClick always receives False here.
        ColumnClick(lvwPersonnelSelect, e.Column, blnDescToASC, 0)

    End Sub

    Public Function PopulateSearchList(ByVal lvwSelect As ListView, Optional ByVal strSQLWhereClause As String = "") As Boolean

        Dim datData As DataSet = New DataSet
        Dim lvwItem As ListViewItem
        Dim datRow As DataRow
        Dim strSQL As String
        Dim strForenames As String
        Dim strSurname As String
        Dim strName As String
        Dim strId As String

        On Error GoTo ErrorTrap

        ' Rows come ordered by surname, then forenames, so the list starts in alphabetical order.
        strSQL = "SELECT * FROM mntPersonnel "
        strSQL = strSQL & " ORDER BY mntPersonSurname, mntPersonForenames"
        GetDataSet(datData, strSQL)

        If Not datData Is Nothing Then
            If datData.Tables.Count > 0 Then
                For Each datRow In datData.Tables(0).Rows
                    strId = datRow.Item("mntPersonId").ToString
                    strSurname = datRow.Item("mntPersonSurname").ToString
                    strForenames = datRow.Item("mntPersonForenames").ToString
                    ' The shown name is "Surname, Forenames", or just the surname when the
                    ' forenames are blank or only spaces.
                    strName = strSurname
                    If Trim$(strForenames) <> "" Then
                        strName = strName & ", " & strForenames
                    End If
                    With lvwSelect
                        lvwItem = New ListViewItem(strName)
                        ' The id is stored as text; the handlers turn it back into an Integer with
                        ' IsNumeric and CInt.
                        lvwItem.Tag = strId
                        ' The order of these Add calls fixes the subitem indexes 1 to 9 used by
                        ' the OK, double-click, edit and add code.
                        lvwItem.SubItems.Add(datRow.Item("mntPersonDepartment").ToString)
                        lvwItem.SubItems.Add(datRow.Item("mntPersonCompany").ToString)
                        ' Only the text "1" shows External; any other value, empty included, shows
                        ' Internal.
                        lvwItem.SubItems.Add(IIf(datRow.Item("mntPersonExternal").ToString = "1", "External", "Internal"))
                        lvwItem.SubItems.Add(datRow.Item("mntPersonTelOffice").ToString)
                        lvwItem.SubItems.Add(datRow.Item("mntPersonMobile").ToString)
                        lvwItem.SubItems.Add(datRow.Item("mntPersonEmail").ToString)
                        lvwItem.SubItems.Add(datRow.Item("mntPersonFax").ToString)
                        lvwItem.SubItems.Add(datRow.Item("mntPersonTelHome").ToString)
                        lvwItem.SubItems.Add(datRow.Item("mntPersonAddress").ToString)
                        .Items.Add(lvwItem)
                    End With
                Next
            End If
        End If

        ' Selecting the first row lets OK work without a click, and an empty list disables Edit
        ' because there is nothing to edit.
        If lvwSelect.Items.Count > 0 Then
            lvwSelect.Items(0).Selected = True
            lvwSelect.Items(0).EnsureVisible()
            lvwSelect.Select()
        Else
            btnPersonnelEdit.Enabled = False
        End If

PopulateSearchList_Exit:

        datData.Dispose()
        datData = Nothing

        ' Reached for an empty result as well, so True only means no error occurred.
        Return True
        Exit Function

ErrorTrap:

        ' On error the method returns False, which RetrievePersonnel reports to the user.
        Call ExceptionHandler()
        Return False

    End Function

    Private Sub btnPersonnelEditClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersonnelEdit.Click
        PersonnelEdit()
    End Sub

    Private Sub PersonnelEdit()

        Dim frmPersonnelEdit As frmPersonnelDetails
        Dim lvwItemTemp As ListViewItem
        Dim strSurname As String
        Dim strForenames As String
        Dim strName As String

        ' The dialog is created before the error trap is set, so the trap's Dispose always has an
        ' object.
        frmPersonnelEdit = New frmPersonnelDetails()

        On Error GoTo ErrorTrap

        ' An empty list disables Edit and returns without showing the dialog.
        If lvwPersonnelSelect.Items.Count = 0 Then
            btnPersonnelEdit.Enabled = False
            Exit Sub
        End If

        ' With nothing selected this index raises an error, which goes to ErrorTrap, and the
        ' dialog is disposed there.
        lvwItemTemp = lvwPersonnelSelect.SelectedItems(0)

        mstrPersonnelName = lvwItemTemp.Text
        mintPersonnelId = CInt(IIf(IsNumeric(lvwItemTemp.Tag), lvwItemTemp.Tag, 0))

        ' PopulateData gets the selected id, and ShowDialog blocks until the dialog closes, after
        ' which PersonModified tells whether anything was saved.
        With frmPersonnelEdit
            .Location = New System.Drawing.Point(250, 220)
            .PopulateData(mintPersonnelId)
            .ShowDialog()
            With frmPersonnelEdit
                If .PersonModified Then
                    strSurname = .txtSurname.Text
                    strForenames = .txtForenames.Text
                    strName = strSurname
                    If Trim$(strForenames) <> "" Then
                        strName = strName & ", " & strForenames
                    End If
                    ' The row is updated in place from the dialog's controls rather than reloaded
                    ' from the database, using the same name format and subitem order as
                    ' PopulateSearchList.
                    lvwItemTemp.Text = strName
                    lvwItemTemp.SubItems(1).Text = .txtDepartment.Text
                    lvwItemTemp.SubItems(2).Text = .txtCompany.Text
                    lvwItemTemp.SubItems(3).Text = IIf(.chkExternal.Checked, "External", "Internal")
                    lvwItemTemp.SubItems(4).Text = .txtContactOffice.Text
                    lvwItemTemp.SubItems(5).Text = .txtContactMobile.Text
                    lvwItemTemp.SubItems(6).Text = .txtContactEmail.Text
                    lvwItemTemp.SubItems(7).Text = .txtContactFax.Text
                    lvwItemTemp.SubItems(8).Text = .txtContactHome.Text
                    lvwItemTemp.SubItems(9).Text = .txtContactAddress.Text
                    ' ColumnClick is applied to column 0 twice in a row, the same sequence the add
                    ' handler uses after inserting a row.
                    ColumnClick(lvwPersonnelSelect, 0, False, 0)
                    ColumnClick(lvwPersonnelSelect, 0, False, 0)
                    ' Only name and id were refreshed from the row here; the other Personnel*
                    ' fields keep any earlier values.
                    ChangePersonnel = True
                End If
            End With
        End With

PersonnelEdit_Exit:

        frmPersonnelEdit.Dispose()
        frmPersonnelEdit = Nothing

        Exit Sub

ErrorTrap:

        Call ExceptionHandler()
        frmPersonnelEdit.Dispose()

    End Sub

    Private Sub btnPersonnelAddClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersonnelAdd.Click

        Dim frmPersonnelAdd As frmPersonnelDetails
        Dim strName As String
        Dim strForenames As String
        Dim strSurname As String
        Dim lvwItemNew As ListViewItem

        frmPersonnelAdd = New frmPersonnelDetails()

        On Error GoTo ErrorTrap

        ' Clearing the id means PopulateData receives 0, where edit passes the selected row's id.
        mstrPersonnelName = ""
        mintPersonnelId = 0

        With frmPersonnelAdd
            .Location = New System.Drawing.Point(250, 220)
            .PopulateData(mintPersonnelId)
            .ShowDialog()
            With frmPersonnelAdd
                If .PersonModified Then
                    strSurname = .txtSurname.Text
                    strForenames = .txtForenames.Text
                    strName = strSurname
                    If Trim$(strForenames) <> "" Then
                        strName = strName & ", " & strForenames
                    End If
                    lvwItemNew = New ListViewItem(strName)
                    ' The new row's id is taken from the dialog's txtPersonId text, so if that
                    ' text is not numeric, later handlers parse it as 0.
                    lvwItemNew.Tag = .txtPersonId.Text
                    lvwItemNew.SubItems.Add(.txtDepartment.Text)
                    lvwItemNew.SubItems.Add(.txtCompany.Text)
                    lvwItemNew.SubItems.Add(IIf(.chkExternal.Checked, "External", "Internal"))
                    lvwItemNew.SubItems.Add(.txtContactOffice.Text)
                    lvwItemNew.SubItems.Add(.txtContactMobile.Text)
                    lvwItemNew.SubItems.Add(.txtContactEmail.Text)
                    lvwItemNew.SubItems.Add(.txtContactFax.Text)
                    lvwItemNew.SubItems.Add(.txtContactHome.Text)
                    lvwItemNew.SubItems.Add(.txtContactAddress.Text)
                    ' The row is added at the end of the list, and Edit is enabled again in case
                    ' the list had been empty.
                    lvwPersonnelSelect.Items.Add(lvwItemNew)
                    btnPersonnelEdit.Enabled = True
                    ColumnClick(lvwPersonnelSelect, 0, False, 0)
                    ColumnClick(lvwPersonnelSelect, 0, False, 0)
                End If
            End With
        End With

PersonnelAdd_Exit:

        frmPersonnelAdd.Dispose()
        frmPersonnelAdd = Nothing

        Exit Sub

ErrorTrap:

        ' Unlike PersonnelEdit, this path does not dispose the dialog.
        Call ExceptionHandler()

    End Sub

End Class
