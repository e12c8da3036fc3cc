Imports Microsoft.Office.Interop

''' <summary>
''' Lets the user pick contacts from the default Outlook Contacts folder and create a personnel
''' record and a user account for each one. PopulateData fills lvwContactsSelect with one row per
''' contact, with each field at a fixed subitem position. When Import Selected is clicked, the
''' checked rows are first tested against email addresses already in mntPersonnel and against the
''' licence quota. Each checked row is then saved as a Person and, once it has an id, as a User
''' linked to that id. The form closes only when the import finishes, and the caller can then read
''' the number of users created from UsersCreated.
''' </summary>
Public Class frmVelvidexUserOutlookImport
    Inherits System.Windows.Forms.Form

    '---------------------------------------------------------------------------
    ' Code for form events
    '---------------------------------------------------------------------------
    Dim mintUsersCreated As Integer

    ''' <summary>
    ''' Holds the number of user accounts created by the last finished import; it is set at the end
    ''' of ImportSelectedContacts, so it is meant to be read after the form closes.
    ''' </summary>
    Public Property UsersCreated() As Integer
        Get
            Return mintUsersCreated
        End Get
        Set(ByVal Value As Integer)
            mintUsersCreated = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the Outlook contacts into the list, and shows any runtime error from that load in a
    ''' message box instead of passing it on to the caller.
    ''' </summary>
    Public Function PopulateData() As Boolean

        On Error GoTo PopulateData_Error

        RetrieveOutlookContacts()

PopulateData_Exit:
        Exit Function

PopulateData_Error:
        MsgBox("An error occurred extracting Outlook data." & vbNewLine & Err.Description, vbCritical, mstrMessageCaption)
        Exit Function


    End Function

    ''' <summary>
    ''' Opens Outlook through interop, reads the default Contacts folder and adds one list row per
    ''' contact, with the wait cursor shown while it runs.
    ''' </summary>
    Private Function RetrieveOutlookContacts() As Boolean

        Dim lngCount As Integer
        Dim contact As Outlook.ContactItem
        Dim items As Outlook.Items
        Dim newContact As ListViewItem
        Dim olApp As New Outlook.Application
        Dim olNS As Outlook.NameSpace
        Dim oFolders As Outlook.Folders
        Dim oDefFolder As Outlook.MAPIFolder
        Dim oSubFolder As Outlook.MAPIFolder
        Dim strAddress As String
        Dim strCompany As String
        Dim strDepartment As String
        Dim strEmail As String
        Dim strFax As String
        Dim strFirstName As String
        Dim strTelMobile As String
        Dim strJobTitle As String
        Dim strLastName As String
        Dim strTelWork As String
        Dim strDefaultFolder As String
        Dim strTitle As String

        olNS = olApp.GetNamespace("MAPI")
        oFolders = olNS.Folders
        oDefFolder = olNS.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)

        items = oDefFolder.Items


        Cursor.Current = Cursors.WaitCursor

        ' iterate each of the sub folders.
        For Each oSubFolder In oDefFolder.Folders
            strDefaultFolder = oSubFolder.Name
        Next

        ' iterate each of the contact items in the folder.
        For lngCount = 1 To items.Count

            ' An item that cannot be read as a ContactItem raises an error here, and the empty
            ' Catch skips it so the remaining contacts still load.
            Try
                contact = items.Item(lngCount)

                With contact
                    strFirstName = .FirstName
                    strLastName = .LastName
                    strTitle = .Title
                    strCompany = .CompanyName
                    strDepartment = .Department
                    strJobTitle = .JobTitle
                    strEmail = .Email1Address
                    strTelWork = .BusinessTelephoneNumber
                    strFax = .BusinessFaxNumber
                    strAddress = .BusinessAddress
                    strTelMobile = .MobileTelephoneNumber
                End With

                newContact = Nothing
                ' The item's own text is blank, so the contact fields become subitems 1 to 11
                ' (last name at 1, email at 4, address at 11). ImportSelectedContacts reads them
                ' back by those indices, so the order of the Add calls below must match it.
                newContact = New ListViewItem("")
                newContact.Tag = ""
                newContact.SubItems.Add(strLastName)
                newContact.SubItems.Add(strFirstName)
                newContact.SubItems.Add(strTitle)
                newContact.SubItems.Add(strEmail)
                newContact.SubItems.Add(strCompany)
                newContact.SubItems.Add(strDepartment)
                newContact.SubItems.Add(strJobTitle)
                newContact.SubItems.Add(strTelWork)
                newContact.SubItems.Add(strFax)
                newContact.SubItems.Add(strTelMobile)
                newContact.SubItems.Add(strAddress)

                lvwContactsSelect.Items.Add(newContact)
            Catch
            End Try

        Next

        Cursor.Current = Cursors.Default
    End Function

    Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    ''' <summary>
    ''' Closes the form without importing, so UsersCreated keeps its earlier value.
    ''' </summary>
    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' The form stays open when the import returns without True, for example when nothing is
    ''' checked or a duplicate email is found, so the user can change the selection and try again.
    ''' </summary>
    Private Sub btnImportSelectedClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportSelected.Click

        If ImportSelectedContacts = True Then
            Close()
        End If

    End Sub

    ''' <summary>
    ''' Checks the selection, then saves each checked row as a Person and a User, counting both. Any
    ''' runtime error jumps to the handler at the end, which shows the error and returns without
    ''' True.
    ''' </summary>
    Private Function ImportSelectedContacts() As Boolean

        Dim sMsg As String
        Dim lngContacts As Integer
        Dim lngTotalSelected As Integer
        Dim lngPersonId As Integer
        Dim lngUsersCreated As Integer
        Dim strAddress As String
        Dim strCompany As String
        Dim strDepartment As String
        Dim strEmail As String
        Dim strFax As String
        Dim strForenames As String
        Dim strMobile As String
        Dim strJobTitle As String
        Dim strSurname As String
        Dim rsTemp As DataSet
        Dim rsRow As DataRow
        Dim strSQL As String
        Dim strTelWork As String
        Dim strTitle As String
        Dim objItem As ListViewItem
        Dim objContact As Person
        Dim objUser As User
        Dim bOK As Boolean


        On Error GoTo ImportSelectedContacts_Error

        Cursor.Current = Cursors.WaitCursor

        lngContacts = 0
        lngUsersCreated = 0
        lngTotalSelected = 0

        ' Only the count matters here; it is used for the empty check and for the licence check.
        For Each objItem In lvwContactsSelect.Items
            If objItem.Checked = True Then
                lngTotalSelected = lngTotalSelected + 1
            End If
        Next

        If lngTotalSelected = 0 Then
            MsgBox("No Outlook contacts have been selected to be imported into welleRio.", vbInformation, mstrMessageCaption)
            Exit Function
        End If

        ' Reads every distinct email already stored in the personnel table so that checked
        ' contacts can be compared against it.
        strSQL = "SELECT DISTINCT mntPersonEmail FROM mntPersonnel"
        modVelvidexUserMaintenance.GetDataSet(rsTemp, strSQL)

        bOK = True

        ' loop for each contacts that have personnel records with the same email address.
        If rsTemp.Tables.Count > 0 AndAlso rsTemp.Tables(0).Rows.Count > 0 Then
            For Each rsRow In rsTemp.Tables(0).Rows
                strEmail = rsRow.Item("mntPersonEmail").ToString
                ' Blank stored emails are skipped so that they do not match contacts that have no
                ' email.
                If strEmail <> "" Then
                    For Each objItem In lvwContactsSelect.Items
                        If objItem.Checked = True Then
                            ' Both sides are trimmed before comparing. The loop does not stop at
                            ' the first match, so one message is shown for every duplicate before
                            ' the import is refused.
                            If Trim(objItem.SubItems(4).Text) = Trim(strEmail) Then
                                MsgBox("A personnel record for contact with email address '" & strEmail & "'" & vbNewLine & "already exists in the database. Please unselect this contact before importing.", vbInformation, mstrMessageCaption)
                                bOK = False
                            End If
                        End If
                    Next
                End If
            Next
        End If

        If bOK = False Then
            Exit Function
        End If

        ' Worked example: with a licence of 10 and 8 current users, checking 3 gives 11, which is
        ' not above 11, so the import goes ahead; checking 4 gives 12 and is refused.
        If (lngTotalSelected + mintCurrentUsers) > (mintLicenceUsers + 1) Then
            sMsg = "Cannot import new user(s) as this will exceed your current user license quota."
            sMsg = sMsg & vbNewLine & "Current license covers " & mintLicenceUsers.ToString & " active users."
            MsgBox(sMsg, vbExclamation, mstrMessageCaption)
            Exit Function
        End If

        ' allow for the usage of the creation of the user
        For Each objItem In lvwContactsSelect.Items
            If objItem.Checked = True Then

                ' These indices follow the order in which RetrieveOutlookContacts added the
                ' subitems.
                strSurname = objItem.SubItems(1).Text
                strForenames = objItem.SubItems(2).Text
                strTitle = objItem.SubItems(3).Text
                strEmail = objItem.SubItems(4).Text
                strCompany = objItem.SubItems(5).Text
                strDepartment = objItem.SubItems(6).Text
                strJobTitle = objItem.SubItems(7).Text
                strTelWork = objItem.SubItems(8).Text
                strFax = objItem.SubItems(9).Text
                strMobile = objItem.SubItems(10).Text
                strAddress = objItem.SubItems(11).Text

                'Add the contact record to the welleRio database
                objContact = Nothing
                ' A new Person is created for each row, and lngPersonId is reset so that an id
                ' from the previous contact cannot carry over.
                objContact = New Person(mbAccessDatabase, mstrConn)
                lngPersonId = 0

                With objContact
                    .PersonAddress = strAddress
                    .PersonCompany = strCompany
                    .PersonDepartment = strDepartment
                    .PersonEmail = strEmail
                    .PersonExternal = False
                    .PersonFax = strFax
                    .PersonForenames = strForenames
                    .PersonJobTitle = strJobTitle
                    .PersonManagement = False
                    .PersonMobile = strMobile
                    .PersonNotes = ""
                    .PersonRetired = False
                    .PersonSurname = strSurname
                    .PersonTelHome = ""
                    .PersonTelOffice = strTelWork
                    .PersonTitle = strTitle

                    ' A failed save shows a message and the contact is not counted. The loop then
                    ' moves on to the next checked row.
                    If .Update(lngPersonId, True) = False Then
                        MsgBox("Could not load personnel/contact details for " & strSurname & ", " & strForenames, vbCritical, mstrMessageCaption)
                        Cursor.Current = Cursors.Default
                    Else
                        ' Update is passed lngPersonId; if the variable is still zero afterwards,
                        ' the id is taken from PersonId instead.
                        If lngPersonId = 0 Then
                            lngPersonId = .PersonId
                        End If

                        lngContacts = lngContacts + 1

                    End If

                End With

                ' Add the Velvidex user record to the welleRio database if > 0 and
                ' checkbox is checked.
                If lngPersonId <> 0 Then

                    objUser = Nothing
                    objUser = New User(mbAccessDatabase, mstrConn)

                    With objUser
                        .UserPassword = "password"
                        ' The login name joins forenames and surname with no space, so "Ann" and
                        ' "Lee" give "AnnLee", while the display name becomes "Ann Lee".
                        .UserName = strForenames & strSurname
                        .UserDisplayName = strForenames & " " & strSurname
                        .UserAccess = CType("1", Integer)
                        .UserLevel = CType("1", Integer)
                        ' Setting UserId to the person id links the account to the personnel
                        ' record just saved.
                        .UserId = lngPersonId

                        If .Update(lngPersonId, True) = False Then
                            MsgBox("Could not create user account for " & strSurname & ", " & strForenames, vbCritical, mstrMessageCaption)

                            Cursor.Current = Cursors.Default
                        Else
                            ' user created.
                            lngUsersCreated = lngUsersCreated + 1
                        End If

                    End With

                End If

            End If


        Next

        Cursor.Current = Cursors.Default
        ' Outlook Import - display message at Outlook dialog after import.
        If lngContacts > 1 Then

            MsgBox(lngContacts.ToString & " Outlook contacts successfully imported into welleRio.", vbInformation, mstrMessageCaption)
        ElseIf lngContacts = 1 Then

            MsgBox("1 Outlook contact successfully imported into welleRio.", vbInformation, mstrMessageCaption)

        Else
            MsgBox("No Outlook contacts were imported into welleRio.", vbInformation, mstrMessageCaption)
        End If

        ' Copied into the field only on this successful path, which UsersCreated then returns.
        mintUsersCreated = lngUsersCreated

        Return True

ImportSelectedContacts_Error:
        MsgBox("An error occurred importing Outlook data." & vbNewLine & Err.Description, vbCritical, mstrMessageCaption)
        Exit Function

    End Function

    ''' <summary>
    ''' Passes the clicked column index to the shared ColumnClick routine, together with the fixed
    ''' arguments False and 0.
    ''' </summary>
    Private Sub lvwColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwContactsSelect.ColumnClick

        'Call the routine that will Sort or Filter the data according to the specified column.
        Call ColumnClick(lvwContactsSelect, e.Column, False, 0)

    End Sub

End Class
