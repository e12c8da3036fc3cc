Option Strict Off

''' <summary>User maintenance jobs through the forms' own handlers, behind the licence check.</summary>
Public Class UserMaintenanceTests
    Implements IClassFixture(Of UserMaintenanceDb)

    ''' <summary>
    ''' Fixture database shared by every test in the class. Each test adds the people and users it
    ''' needs and finds them again by id, user name or email.
    ''' </summary>
    Private ReadOnly mDb As UserMaintenanceDb

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test but creates the fixture once, so the
    ''' constructor runs before every test against the same database.
    ''' </summary>
    Public Sub New(db As UserMaintenanceDb)
        mDb = db
        ' Runs before each test. The Outlook import test calls Apply again with a licence user
        ' count of 5.
        mDb.Apply()
    End Sub

    ''' <summary>
    ''' Finds the list row whose Tag matches the given id, comparing both as text, so a tag of 7
    ''' matches whether it is held as an Integer or as "7". First throws when no row carries that
    ''' tag, so a test fails at that point if the form did not list the expected record.
    ''' </summary>
    Private Shared Function Item(lvw As ListView, tag As Integer) As ListViewItem
        Return lvw.Items.Cast(Of ListViewItem).First(Function(i) CStr(i.Tag) = tag.ToString())
    End Function

    ''' <summary>
    ''' A new user is created from the maintenance list through the details dialog and linked to a
    ''' person. The saved user row takes that person's id as its own id.
    ''' </summary>
    <Fact>
    Public Sub NewUserLinkedToPersonIsSavedWithThatPersonsId()
        ' The person's id doubles as the expected user id: the list row is looked up by it, and
        ' mntUserId is compared with it.
        Dim personId As Integer = mDb.AddPerson("Linkwell", "Anna")
        ' Answerer.Run takes the answering script first and the action second. Each OnForm handler
        ' drives the form of that type when it appears, while the action opens the forms.
        Answerer.Run(Sub(d)
                         d.OnForm(Of frmVelvidexUserDetails)(Sub(f)
                                                                 f.txtUsername.Text = "annalink"
                                                                 f.txtPassword.Text = "secret1"
                                                                 ' The person is linked before OK is clicked, so the
                                                                 ' selected person is attached before the details are
                                                                 ' saved. The selection form this opens is answered
                                                                 ' by the second handler.
                                                                 Click(f, "btnPersonnelLinkClick")
                                                                 Click(f, "btnOKClick")
                                                             End Sub)
                         d.OnForm(Of frmPersonnelSelect)(Sub(f)
                                                             Item(f.lvwPersonnelSelect, personId).Selected = True
                                                             Click(f, "btnOKClick")
                                                         End Sub)
                     End Sub,
                     Sub()
                         Using main As New frmVelvidexUserMaintenance
                             Click(main, "btnUserNewClick")
                             ' The new user shows up in the maintenance list at once. The row is
                             ' tagged with the person's id and its text is the user name.
                             Assert.Equal("annalink", Item(main.lvwUserSelect, personId).Text)
                         End Using
                     End Sub)
        ' Query binds @p0 to the first value after the SQL, and any further values to @p1 onwards
        ' in order.
        Dim rows As DataTable = mDb.Query("SELECT * FROM mntUser WHERE mntUserName = @p0", "annalink")
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(personId, CInt(rows.Rows(0)("mntUserId")))
        Assert.Equal("secret1", rows.Rows(0)("mntUserPassword").ToString())
        ' The user was created without touching the access level, so 1 is the value the new user
        ' is expected to get by default.
        Assert.Equal("1", rows.Rows(0)("mntUserAccess").ToString())
    End Sub

    <Fact>
    Public Sub EditedAccessLevelAndDisabledFlagAreSaved()
        Dim personId As Integer = mDb.AddPerson("Editson", "Ed")
        ' The existing user starts at access level 1, so the change to 2 made in the dialog is
        ' visible in the saved row.
        mDb.AddUser(personId, "ededit", "secret2", 1)
        ' Collects the list text while the maintenance form is still open, because the form is
        ' disposed once the action's Using block ends.
        Dim shown As String = ""
        Answerer.Run(Sub(d)
                         d.OnForm(Of frmVelvidexUserDetails)(Sub(f)
                                                                 f.cboAccessLevel.SelectedValue = "2"
                                                                 f.chkDisabled.Checked = True
                                                                 Click(f, "btnOKClick")
                                                             End Sub)
                         ' The action shows the maintenance form modally. This handler selects the
                         ' user and clicks Edit, which opens the details dialog answered by the
                         ' first handler. It then reads the refreshed row and closes the form so
                         ' ShowDialog can return.
                         d.OnForm(Of frmVelvidexUserMaintenance)(Sub(f)
                                                                     Item(f.lvwUserSelect, personId).Selected = True
                                                                     Click(f, "btnUserEditClick")
                                                                     ' Sub-items 3 and 5 are the access and disabled
                                                                     ' columns. The expected result is "Read Only/Yes",
                                                                     ' so access level 2 is displayed as "Read Only" and
                                                                     ' a disabled user as "Yes".
                                                                     shown = Item(f.lvwUserSelect, personId).SubItems(3).Text & "/" & Item(f.lvwUserSelect, personId).SubItems(5).Text
                                                                     ' Without this Close the modal ShowDialog in the
                                                                     ' action would never return and the test would not
                                                                     ' finish.
                                                                     f.Close()
                                                                 End Sub)
                     End Sub,
                     Sub()
                         Using main As New frmVelvidexUserMaintenance
                             main.ShowDialog()
                         End Using
                     End Sub)
        Assert.Equal("Read Only/Yes", shown)
        Dim row As DataRow = mDb.Query("SELECT * FROM mntUser WHERE mntUserId = @p0", personId).Rows(0)
        Assert.Equal("2", row("mntUserAccess").ToString())
        ' The ticked Disabled box is stored as 1 in mntUserDisabled.
        Assert.Equal("1", row("mntUserDisabled").ToString())
    End Sub

    <Fact>
    Public Sub PersonIsAddedAsMadeByTheUserOnTheCommandLine()
        ' Runs the test executable itself as a child process under mono, passing a user id of 1
        ' and a password. The path is wrapped in quotes so a base directory containing spaces
        ' stays a single argument.
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BeldeBex.Tests.exe") & """ /user=1 /pwd=changeme") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        ' The child is given the fixture's connection string through its environment, so it writes
        ' to this test's database. The new person's id is read back from the child's standard
        ' output.
        psi.EnvironmentVariables("BELDEBEX_SCENARIO_CONN") = mDb.ConnectionString
        Dim newId As String
        Using p As Process = Process.Start(psi)
            ' Standard output is read to the end before WaitForExit. Waiting first could stall if
            ' the child filled the pipe and blocked.
            newId = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
        End Using
        ' The new person is found by email and then compared with the id the child printed, which
        ' ties the printed value to the row that was inserted.
        Dim row As DataRow = mDb.Query("SELECT * FROM mntPersonnel WHERE mntPersonEmail = @p0", "mo.addams@example.com").Rows(0)
        Assert.Equal(newId, row("mntPersonId").ToString())
        Assert.Equal("Addams", row("mntPersonSurname").ToString())
        Assert.Equal(45.5D, CDec(row("mntPersonInternalRate")))
        ' mntPersonModifiedBy must equal 1, the user id passed as /user=1 on the child's command
        ' line.
        Assert.Equal("1", row("mntPersonModifiedBy").ToString())
    End Sub

    <Fact>
    Public Sub RetiredPersonEditedStaysRetired()
        Dim personId As Integer = mDb.AddPerson("Oldfield", "Ruth")
        ' The person is marked retired directly in the table, so only the edit made through the
        ' form can change the flag.
        mDb.Execute("UPDATE mntPersonnel SET mntPersonRetired = 1 WHERE mntPersonId = @p0", personId)
        Dim messages = Answerer.Run(Sub(d) d.OnForm(Of frmPersonnelDetails)(Sub(f)
                                                                f.txtJobTitle.Text = "Archivist"
                                                                f.ntxStandardRate.Text = "30.00"
                                                                Click(f, "btnOKClick")
                                                            End Sub),
                     Sub()
                         Using sel As New frmPersonnelSelect
                             ' Show is used rather than ShowDialog so the action keeps running and
                             ' can select the row and click Edit itself. The details dialog that
                             ' Edit opens is answered by the handler.
                             sel.Show()
                             Item(sel.lvwPersonnelSelect, personId).Selected = True
                             Click(sel, "btnPersonnelEditClick")
                         End Using
                     End Sub)
        ' An empty list means the save raised no message boxes at all.
        Assert.Empty(messages)
        Dim row As DataRow = mDb.Query("SELECT * FROM mntPersonnel WHERE mntPersonId = @p0", personId).Rows(0)
        Assert.Equal("Archivist", row("mntPersonJobTitle").ToString())
        ' Editing the job title and rate leaves the retired flag at 1.
        Assert.Equal("1", row("mntPersonRetired").ToString())
    End Sub

    <Fact>
    Public Sub TwoOutlookContactsBecomeTwoPeopleAndTwoUsers()
        ' Writes two tab-separated contact lines of eleven fields into the folder the import
        ' reads. The first two fields become forenames and surname, and the seventh is the email
        ' the assertions look the person up by.
        IO.File.WriteAllLines(IO.Path.Combine(mDb.OfficeFolder, "contacts.txt"), {
            String.Join(vbTab, "Olive", "Outlook", "Ms", "Acme", "Sales", "Manager", "olive@example.com", "0101", "0102", "1 High St", "0701"),
            String.Join(vbTab, "Oscar", "Import", "Mr", "Acme", "IT", "Engineer", "oscar@example.com", "0201", "0202", "2 High St", "0702")})
        ' The fixture is applied again with a licence user count of 5, after the contacts file has
        ' been written.
        mDb.Apply(licenceUsers:=5)
        Dim messages = Answerer.Run(Sub(d)
                                        d.OnForm(Of frmVelvidexUserOutlookImport)(Sub(f)
                                                                                      ' Both contacts are ticked, so both are imported;
                                                                                      ' the message expects a count of 2.
                                                                                      For Each i As ListViewItem In f.lvwContactsSelect.Items
                                                                                          i.Checked = True
                                                                                      Next
                                                                                      Click(f, "btnImportSelectedClick")
                                                                                  End Sub)
                                    End Sub,
                                    Sub()
                                        Using main As New frmVelvidexUserMaintenance
                                            Click(main, "mnuImportClick")
                                            ' The user name is the forenames followed by the
                                            ' surname with no separator, as in "OliveOutlook".
                                            Assert.Contains(main.lvwUserSelect.Items.Cast(Of ListViewItem), Function(i) i.Text = "OliveOutlook")
                                        End Using
                                    End Sub)
        Assert.Equal({"2 Outlook contacts successfully imported into welleRio."}, messages.ToArray())
        For Each email As String In {"olive@example.com", "oscar@example.com"}
            Dim person As DataRow = mDb.Query("SELECT * FROM mntPersonnel WHERE mntPersonEmail = @p0", email).Rows(0)
            ' Each imported person must have exactly one user row, keyed by the person's id.
            Dim user As DataTable = mDb.Query("SELECT * FROM mntUser WHERE mntUserId = @p0", person("mntPersonId"))
            Assert.Equal(1, user.Rows.Count)
            Assert.Equal(person("mntPersonForenames").ToString() & person("mntPersonSurname").ToString(), user.Rows(0)("mntUserName").ToString())
        Next
    End Sub

    <Fact>
    Public Sub TickedAccessItemsAreSavedAndTickedOnReopening()
        Dim personId As Integer = mDb.AddPerson("Accessor", "Al")
        mDb.AddUser(personId, "alaccess", "secret3", 1)
        ' Adds a programme under organisation 1, then reads its generated id back by name, since
        ' the insert returns nothing.
        mDb.Execute("INSERT INTO prgProgramme (prgProgrammeName, prgProgrammeCode, prgProgParentOrgId, prgProgParentProgID, prgProgSubProgramme, prgProgDisabled) VALUES (@p0, @p1, 1, 0, 0, 0)", "Programme A", "PA")
        Dim prgId As Integer = CInt(mDb.Query("SELECT prgProgrammeId FROM prgProgramme WHERE prgProgrammeName = @p0", "Programme A").Rows(0)(0))
        ' The project's parent programme is the one just added, so both sit in the same tree under
        ' organisation 1.
        mDb.Execute("INSERT INTO prjProject (prjProjectName, prjProjectCode, prjProjectParentProgId, prjProjectParentOrgId, prjProjectParentProjectID, prjProjectSubProject, prjProjectDisabled, prjProjectInitiative) VALUES (@p0, @p1, @p2, 1, 0, 0, 0, 0)", "Project A", "JA", prgId)
        Dim prjId As Integer = CInt(mDb.Query("SELECT prjProjectId FROM prjProject WHERE prjProjectName = @p0", "Project A").Rows(0)(0))
        Dim ticked As New List(Of String)
        Answerer.Run(Sub(d)
                         d.OnForm(Of frmVelvidexUserAccess)(Sub(f)
                                                                Dim found As Boolean
                                                                ' FindTreeNode searches from the root node for the
                                                                ' tag "PG" followed by the id. The test relies on it
                                                                ' leaving the matching node selected, because the
                                                                ' next line ticks the selected node.
                                                                f.FindTreeNode(f.tvwStructure, f.tvwStructure.Nodes(0), "PG" & prgId, found)
                                                                f.tvwStructure.SelectedNode.Checked = True
                                                                ' found is reset before the second search so that
                                                                ' search starts in the same state as the first.
                                                                found = False
                                                                f.FindTreeNode(f.tvwStructure, f.tvwStructure.Nodes(0), "PJ" & prjId, found)
                                                                f.tvwStructure.SelectedNode.Checked = True
                                                                Click(f, "btnOKClick")
                                                            End Sub)
                     End Sub,
                     Sub()
                         ' The first dialog is answered by the handler, which ticks the two nodes
                         ' and saves them. The second instance is never shown, so its tree holds
                         ' only what its constructor loaded from the saved rows.
                         Using f As New frmVelvidexUserAccess(personId)
                             f.ShowDialog()
                         End Using
                         Using f As New frmVelvidexUserAccess(personId)
                             ticked.AddRange(AllNodes(f.tvwStructure.Nodes).Where(Function(n) n.Checked).Select(Function(n) CStr(n.Tag)))
                         End Using
                     End Sub)
        ' Each saved row becomes its type followed by its item id, for example "PRG" followed by
        ' the programme id.
        Dim saved = mDb.Query("SELECT * FROM mntUserAccess WHERE mntUserId = @p0", personId).Rows.Cast(Of DataRow).Select(Function(r) r("mntUserAccessType").ToString() & r("mntUserAccessItemId").ToString()).ToList()
        ' Only the programme and project were ticked, yet three rows are expected, including ORG1
        ' for their organisation. Ordinal sorting puts ORG before PRG and PRG before PRJ. The tree
        ' tags use PG and PJ while the table uses PRG and PRJ.
        Assert.Equal({"ORG1", "PRG" & prgId, "PRJ" & prjId}, saved.OrderBy(Function(s) s).ToArray())
        Assert.Contains("PG" & prgId, ticked)
        Assert.Contains("PJ" & prjId, ticked)
    End Sub

    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Flattens the tree depth-first: each node comes before its descendants, and all of its
        ' descendants come before its next sibling.
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub SeededNoLicenceKeyStopsAtTheLicenceCheck()
        ' Sets the module-level licence fields directly and calls the check itself, without going
        ' through any form.
        mstrLicenceKey = "NONE"
        mbLicenceCheckOn = True
        CheckLicenceDetails()
        Assert.True(mbLicenceFailure)
    End Sub

    <Fact>
    Public Sub NonAdministratorIsRefused()
        Dim personId As Integer = mDb.AddPerson("General", "Gina")
        mDb.AddUser(personId, "ginagen", "secret4", 1)
        ' Signs in as a user with access level 1 by setting the current-user fields that the check
        ' reads.
        mstrCurrentUserId = personId.ToString()
        mstrCurrentPassword = "secret4"
        ' result starts as True, so the False assertion shows the check really returned False.
        Dim result As Boolean = True
        ' CheckUserTable is a private shared method, so it is called through reflection. Option
        ' Strict Off lets the Object returned by Invoke be assigned to the Boolean.
        Dim messages = Answerer.Run(Sub() result = GetType(modVelvidexUserMaintenance).GetMethod("CheckUserTable", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing))
        Assert.False(result)
        Assert.Equal({"User must have welleRio administrator privileges to access the User Maintenance module."}, messages.ToArray())
    End Sub

    <Fact>
    Public Sub FiveCharacterPasswordIsRefusedAndNothingSaved()
        ' The row count taken beforehand proves the refused save added no user at all.
        Dim before As Integer = mDb.Query("SELECT * FROM mntUser").Rows.Count
        Dim messages = Answerer.Run(Sub(d)
                                        d.OnForm(Of frmVelvidexUserDetails)(Sub(f)
                                                                                f.txtUsername.Text = "shortpw"
                                                                                ' "abc12" is five characters, one short of the six
                                                                                ' the message asks for.
                                                                                f.txtPassword.Text = "abc12"
                                                                                Click(f, "btnOKClick")
                                                                                ' The refused OK leaves the details form open, so
                                                                                ' the handler closes it itself.
                                                                                f.Close()
                                                                            End Sub)
                                    End Sub,
                                    Sub()
                                        Using main As New frmVelvidexUserMaintenance
                                            Click(main, "btnUserNewClick")
                                        End Using
                                    End Sub)
        Assert.Equal({"Please enter a password of at least six characters."}, messages.ToArray())
        Assert.Equal(before, mDb.Query("SELECT * FROM mntUser").Rows.Count)
        Assert.Equal(0, mDb.Query("SELECT * FROM mntUser WHERE mntUserName = @p0", "shortpw").Rows.Count)
    End Sub

    <Fact>
    Public Sub PersonAlreadyLinkedIsRefused()
        Dim personId As Integer = mDb.AddPerson("Taken", "Tom")
        ' The person already has a user, so choosing them again in the selection form must be
        ' refused.
        mDb.AddUser(personId, "tomtaken", "secret5", 1)
        Dim changed As Boolean = True
        Dim messages = Answerer.Run(Sub(d)
                                        d.OnForm(Of frmPersonnelSelect)(Sub(f)
                                                                            Item(f.lvwPersonnelSelect, personId).Selected = True
                                                                            Click(f, "btnOKClick")
                                                                            ' ChangePersonnel is read after OK and is expected
                                                                            ' to stay False once the choice is refused.
                                                                            changed = f.ChangePersonnel
                                                                            f.Close()
                                                                        End Sub)
                                    End Sub,
                                    Sub()
                                        Using sel As New frmPersonnelSelect
                                            sel.ShowDialog()
                                        End Using
                                    End Sub)
        Assert.Equal({"A user account has already been configured for this personnel record."}, messages.ToArray())
        Assert.False(changed)
    End Sub
End Class
