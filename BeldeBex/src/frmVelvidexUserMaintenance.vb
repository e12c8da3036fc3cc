' Lists application users joined to their personnel details in a list view, and opens a details
' dialog to edit or add one user or an import dialog to create several. The constructor fills the
' list through PopulateData and PopulateSearchList and records the outcome in mbUsersRetrieved,
' which callers read through UsersRetrieved. Editing, adding and importing each count enabled rows
' from the list's sixth column into mintCurrentUsers when mintLicenceUsers is non-zero, then open
' a modal dialog. After the dialog closes they patch the selected row, append a new row, or clear
' and reload the whole list. The list view is the source for these counts, so every method that
' writes or reads rows must keep the same column order: username, surname, forenames, access,
' level, disabled.
Option Strict Off
Option Explicit On

Public Class frmVelvidexUserMaintenance

    ''' <summary>
    ''' True only when PopulateSearchList added at least one row during construction; PopulateData
    ''' sets it and UsersRetrieved reads it back.
    ''' </summary>
    Dim mbUsersRetrieved As Boolean

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        Call Me.PopulateData()

    End Sub

    '#########################################################################################################
    Public Property UsersRetrieved() As Boolean
        Get
            UsersRetrieved = mbUsersRetrieved
        End Get
        Set(ByVal Value As Boolean)
            mbUsersRetrieved = False
        End Set
    End Property

    '#########################################################################################################
    Private Function PopulateData()
        '---------------------------------------------------------------
        'NB: This is where the form populates itself before showing !!! 
        '---------------------------------------------------------------
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' A False result covers both an empty result set and an error caught inside
        ' PopulateSearchList, because its handler exits without assigning a result.
        If Not PopulateSearchList() Then
            'User length warning
            MsgBox("No Users were retrieved - exiting from User Maintenance module.", _
                MsgBoxStyle.Exclamation, mstrMessageCaption)
            mbUsersRetrieved = False
        Else
            mbUsersRetrieved = True
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Function


    '#########################################################################################################
    Private Sub lvwUserSelectDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwUserSelect.DoubleClick
        Call UserEdit()
    End Sub

    '#########################################################################################################
    Private Sub lvwUserSelectColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwUserSelect.ColumnClick
        Call ColumnClick(lvwUserSelect, e.Column, False, 0)
    End Sub

    '#########################################################################################################
    Public Function PopulateSearchList() As Boolean
        'loads the user list with the users and their linked person details
        On Error GoTo ErrHandler

        Dim rsTemp As New DataSet                                               'temp recSet
        Dim itmListItem As ListViewItem
        Dim drTemp As DataRow
        Dim strTemp, strSurname, strForenames As String
        Dim bDisabled As Boolean

        Dim strSQL As String
        
        ' The left outer join keeps users that have no matching personnel row, so their surname
        ' and forename columns come back null rather than the user being dropped.
        strSQL = "SELECT u.*, p.* FROM mntUser u LEFT OUTER JOIN mntPersonnel p ON u.mntUserId = p.mntPersonId"
        strSQL &= " ORDER BY u.mntUsername, p.mntPersonSurname"

        Call GetDataSet(rsTemp, strSQL)

        If Not rsTemp Is Nothing Then
            If rsTemp.Tables.Count > 0 Then
                ' Rows are appended to whatever the list already holds, so a caller that reloads
                ' must clear lvwUserSelect first, as OutlookImport does.
                For Each drTemp In rsTemp.Tables(0).Rows
                    'Column 1 : Username  (and ID as .Tag)
                    Dim strUserId As String
                    strUserId = drTemp.Item("mntUserId").ToString

                    Dim strAccess As String
                    strAccess = drTemp.Item("mntUserAccess").ToString

                    'Column 4 : Access
                    strTemp = IIf(strAccess = "0", "Administrator", "General")
                    ' The IIf above gives Administrator for "0" and General otherwise, and this
                    ' line turns "2" into Read Only, so "1", an empty value or any other code
                    ' stays General.
                    If strAccess = "2" Then strTemp = "Read Only"

                    'Column 5 : Levels
                    Dim strLevel As String
                    strLevel = drTemp.Item("mntUserLevel").ToString()
                    ' Only the text "1" counts as Restricted; a null column converts to an empty
                    ' string and shows Unrestricted.
                    strLevel = IIf(strLevel = "1", "Restricted", "Unrestricted")

                    ' The disabled flag must be exactly "1"; this later becomes the sixth column's
                    ' "Yes" or "No", which the licence counts compare against.
                    bDisabled = IIf(drTemp.Item("mntUserDisabled").ToString() = "1", True, False)

                    'Column 2 : Surname
                    'Column 3 : Forenames
                    '
                    'Set Surname and Forenames to 'n/a' for the user with Id 1
                    '
                    strSurname = drTemp.Item("mntPersonSurname").ToString()
                    ' For a user with no personnel row, the null columns convert to empty strings
                    ' rather than raising an error.
                    strForenames = drTemp.Item("mntPersonForenames").ToString()

                    ' The user whose Id is 1 always shows n/a for both names, whatever the joined
                    ' personnel row holds; UserEdit repeats this after an edit.
                    If strUserId = "1" Then
                        strSurname = "n/a"
                        strForenames = "n/a"
                    End If

                    itmListItem = Nothing
                    itmListItem = New ListViewItem(drTemp.Item("mntUsername").ToString)
                    ' The user Id is kept as text in Tag; UserEdit converts it back to a number
                    ' before loading the details dialog.
                    itmListItem.Tag = strUserId
                    itmListItem.SubItems.Add(strSurname)
                    itmListItem.SubItems.Add(strForenames)
                    itmListItem.SubItems.Add(strTemp)
                    itmListItem.SubItems.Add(strLevel)
                    itmListItem.SubItems.Add(IIf(bDisabled, "Yes", "No"))

                    'Add Item to Listview
                    lvwUserSelect.Items.Add(itmListItem)

                Next drTemp
            End If
        End If

        'Ensure First User is Selected
        If (lvwUserSelect.Items.Count > 0) Then
            lvwUserSelect.Items.Item(0).Selected = True
            lvwUserSelect.Items.Item(0).EnsureVisible()
            lvwUserSelect.Select() 'set the keyboard focus
            ' Selecting the first row and giving the list focus means a user can press Edit at
            ' once without clicking a row.
            PopulateSearchList = True
        Else
            'Disable Buttons - if no users defined
            btnUserEdit.Enabled = False
            ' With no rows, the edit button is disabled; UserEdit makes the same check in case the
            ' list empties later.
            PopulateSearchList = False
        End If

        rsTemp.Dispose()
        rsTemp = Nothing

        Exit Function
' Any runtime error in the query or loop lands here; the function then returns its default value,
' False.
ErrHandler:
        Call ExceptionHandler()
        Exit Function

    End Function

    '### Support Functions ##################################################################################
    Private Sub btnUserEditClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserEdit.Click
        Call UserEdit()
    End Sub

    Private Sub UserEdit()
        Dim frmDetail As New frmVelvidexUserDetails   'form to be loaded

        On Error GoTo ErrHandler

        'Only continue if a user is selected
        If lvwUserSelect.Items.Count = 0 Then
            btnUserEdit.Enabled = False
            Exit Sub
        ElseIf (lvwUserSelect.SelectedItems.Count = 0) Then
            Exit Sub
        End If

        'Reset User Count
        mintCurrentUsers = 0
        'Count number of Active Users
        Dim itmListItem As ListViewItem
        Dim intTemp As Integer

        'Count Active Users
        If mintLicenceUsers <> 0 Then
            ' A row counts as active when its sixth column, index 5, reads "No" in any letter
            ' case; with a zero licence limit the count stays 0.
            For Each itmListItem In lvwUserSelect.Items
                If UCase(itmListItem.SubItems.Item(5).Text) = "NO" Then
                    mintCurrentUsers = mintCurrentUsers + 1
                End If
            Next itmListItem
        End If

        itmListItem = lvwUserSelect.SelectedItems.Item(0)
        ' A Tag that is not numeric becomes 0, the same Id NewUser passes when adding.
        intTemp = IIf(IsNumeric(itmListItem.Tag), itmListItem.Tag, 0)
        ' The details dialog is loaded before it is shown; NewUser makes the same call with 0 and
        ' True.
        Call frmDetail.PopulateData(intTemp, False)

        'Call form to edit/add user
        frmDetail.ShowDialog()


        With frmDetail
            'if user details changed, Update the UI listview - this will have already been manipulated via the data layer
            If .UserModified Then
                itmListItem.Text = .txtUsername.Text
                itmListItem.SubItems.Item(1).Text = .txtSurname.Text
                itmListItem.SubItems.Item(2).Text = .txtForenames.Text
                itmListItem.SubItems.Item(3).Text = .cboAccessLevel.Text
                itmListItem.SubItems.Item(4).Text = IIf(.chkRestricted.Checked, "Restricted", "Unrestricted")
                itmListItem.SubItems.Item(5).Text = IIf(.chkDisabled.Checked, "Yes", "No")
                '
                ' Set Surname and Forenames to 'n/a' for the user with Id 1
                '
                If intTemp = 1 Then
                    itmListItem.SubItems.Item(1).Text = "n/a"
                    itmListItem.SubItems.Item(2).Text = "n/a"
                End If
            End If
        End With


        ' The dialog is disposed only on the normal path; the error handler exits without
        ' disposing it.
        frmDetail.Dispose()
        frmDetail = Nothing
        Exit Sub
ErrHandler:
        Call ExceptionHandler()
        Exit Sub
    End Sub


    Private Sub btnUserNewClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserNew.Click
        Call NewUser()
    End Sub

    Private Function NewUser() As Boolean
        Dim frmDetail As New frmVelvidexUserDetails   'form to be loaded

        On Error GoTo ErrHandler

        Dim itmListItem As ListViewItem
        Dim strMessage As String
        'Count Active Users
        If mintLicenceUsers <> 0 Then
            'Reset User Count
            mintCurrentUsers = 0
            ' This recount uses the same "No" test on column index 5 as UserEdit and
            ' OutlookImport.
            For Each itmListItem In lvwUserSelect.Items
                If UCase(itmListItem.SubItems.Item(5).Text) = "NO" Then
                    mintCurrentUsers = mintCurrentUsers + 1
                End If
            Next itmListItem

            ' The dialog is refused only when the active count is already above the limit; with a
            ' limit of 5, five active rows pass and six are blocked.
            If (mintCurrentUsers >= mintLicenceUsers + 1) Then
                strMessage = "Cannot create a new user as this will exceed your current user license quota."
                strMessage = strMessage & vbNewLine & "Current license covers " & mintLicenceUsers.ToString & " active users."
                MsgBox(strMessage, MsgBoxStyle.Exclamation, mstrMessageCaption)
                Exit Function
            End If
        End If

        'variables for new person
        Call frmDetail.PopulateData(0, True)

        'call form to add user
        frmDetail.ShowDialog()

        'Update List
        With frmDetail
            If .UserModified Then
                'Handle params passed back from form
                itmListItem = New ListViewItem(.txtUsername.Text)
                ' The new row takes its Id from the dialog's txtUserId text, so later edits of
                ' this row load that Id.
                itmListItem.Tag = .txtUserId.Text
                itmListItem.SubItems.Add(.txtSurname.Text)
                itmListItem.SubItems.Add(.txtForenames.Text)
                itmListItem.SubItems.Add(.cboAccessLevel.Text)
                itmListItem.SubItems.Add(IIf(.chkRestricted.Checked, "Restricted", "Unrestricted"))
                ' Values are appended in the same column order PopulateSearchList uses, so the
                ' index 5 licence test still reads this row.
                itmListItem.SubItems.Add(IIf(.chkDisabled.Checked, "Yes", "No"))

                'Add New Item
                lvwUserSelect.Items.Add(itmListItem)
            End If
        End With


        frmDetail.Dispose()
        frmDetail = Nothing
        Exit Function
ErrHandler:
        Call ExceptionHandler()
        Exit Function
    End Function


    Private Sub btnUserOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserOK.Click
        Me.Close()
    End Sub

    Private Sub mnuNewClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        Call Me.NewUser()
    End Sub

    Private Sub mnuOpenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Call Me.UserEdit()
    End Sub

    Private Sub mnuImportClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        Call Me.OutlookImport()

    End Sub

    Private Sub mnuExitClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Call Me.Close()

    End Sub

    Private Function OutlookImport() As Boolean
        Dim frmDetail As New frmVelvidexUserOutlookImport   'form to be loaded

        On Error GoTo ErrHandler

        'Reset User Count
        mintCurrentUsers = 0
        'Count number of Active Users
        Dim itmListItem As ListViewItem
        If mintLicenceUsers <> 0 Then
            For Each itmListItem In lvwUserSelect.Items
                If UCase(itmListItem.SubItems.Item(5).Text) = "NO" Then
                    mintCurrentUsers = mintCurrentUsers + 1
                End If
            Next itmListItem
        End If

        Call frmDetail.PopulateData()

        'call form to import users
        frmDetail.ShowDialog()

        'Update List
        With frmDetail
            'if any users were created, reload the list
            If .UsersCreated > 0 Then
                ' Clearing first is required because PopulateSearchList only appends; without it
                ' every existing user would appear twice.
                lvwUserSelect.Items.Clear()
                Call PopulateSearchList()

            End If
        End With


        frmDetail.Dispose()
        frmDetail = Nothing
        Exit Function
ErrHandler:
        Call ExceptionHandler()
        Exit Function
    End Function
    
    Private Sub btnDisableEnableClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisableEnable.Click

    End Sub
End Class
