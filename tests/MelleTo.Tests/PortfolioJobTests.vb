Option Strict Off

''' <summary>
''' Portfolio items, personnel, audit trail and the user-maintenance launch, driven from the main
''' window's own menus and dialogs, behind the licence check.
''' </summary>
Public Class PortfolioJobTests
    Implements IClassFixture(Of MainDb)

    ''' <summary>
    ''' The fixture is shared by every test in the class. Tests create their own organisations and
    ''' rows and do not clean them up.
    ''' </summary>
    Private ReadOnly mDb As MainDb

    Public Sub New(db As MainDb)
        mDb = db
    End Sub

    ''' <summary>Selects a node as the window does after an edit (no AfterSelect processing).</summary>
    Private Shared Sub SelectNode(frm As frmMain, tag As String)
        ' The flag stays set only while SelectedNode is assigned, so the form's AfterSelect work
        ' is skipped for this one selection. Clearing it afterwards lets later selections be
        ' processed normally.
        Velvidex.mbTreeviewCancelSelect = True
        frm.tvwMainLeft.SelectedNode = FindNode(frm.tvwMainLeft.Nodes, tag)
        Velvidex.mbTreeviewCancelSelect = False
    End Sub

    ''' <summary>Points the tree menu at a node, as a right mouse press over it does.</summary>
    Private Shared Sub PointAt(frm As frmMain, tag As String)
        Dim node As TreeNode = FindNode(frm.tvwMainLeft.Nodes, tag)
        ' Bringing the node into view makes its Bounds give a point that the tree's hit test can
        ' find.
        node.EnsureVisible()
        ' The point lies 2 pixels inside the node's top-left corner. Assert.Same then checks that
        ' the tree itself maps this point back to the same node.
        Dim pt As New Point(node.Bounds.X + 2, node.Bounds.Y + 2)
        Assert.Same(node, frm.tvwMainLeft.GetNodeAt(pt))
        ' The form keeps the last right-press position in the private field ptTreeview, and the
        ' tree menu acts on the node at that point. If the field were renamed, GetField would
        ' return Nothing and SetValue would throw.
        GetType(frmMain).GetField("ptTreeview", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, pt)
    End Sub

    Private Function NewOrg(name As String, parent As Integer) As Integer
        ' Each organisation is added with an empty code and not disabled. Parent 1 is the root
        ' organisation, which shows in the tree as "OR1".
        Return CInt(mDb.Execute("INSERT INTO orgOrganisation (orgOrganisationName, orgOrganisationCode, orgParentOrgID, orgDisabled) VALUES (@p0, '', @p1, 0); SELECT @@IDENTITY", name, parent))
    End Function

    <Fact>
    Public Sub NewOrganisationLevelLandsUnderItsParent()
        Dim parent As Integer = NewOrg("Division North", 1)
        Dim tree As TreeNode = Nothing
        ' The frmOrganisationEdit answer is registered before the main window starts, because the
        ' edit dialog opens modally inside the menu click.
        Dim messages = Answerer.Run(Sub(a) a.OnForm(Of frmOrganisationEdit)(Sub(f)
                                                                              f.txtDescriptive.Text = "Region East"
                                                                              f.btnOK.PerformClick()
                                                                          End Sub),
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            ' The new level's parent is taken from the selected
                                            ' node.
                                            SelectNode(frm, "OR" & parent)
                                            frm.mnuMainNewOrganisation.PerformClick()
                                            tree = FindNode(frm.tvwMainLeft.Nodes, "OR" & parent)
                                        End Using
                                    End Sub)
        Dim row As DataRow = mDb.Query("SELECT * FROM orgOrganisation WHERE orgOrganisationName = 'Region East'").Rows(0)
        Assert.Equal(parent, CInt(row("orgParentOrgID")))
        ' The parent node ends up with exactly one child, the new level, tagged "OR" followed by
        ' its database id.
        Assert.Equal({"Region East"}, tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal("OR" & row("orgOrganisationId").ToString, CStr(tree.Nodes(0).Tag))
        Assert.Equal({"New Organisation : 'Region East' has been initialised."}, messages)
    End Sub

    <Fact>
    Public Sub OrganisationLevelWithoutNameIsRefused()
        Dim before As Integer = mDb.Query("SELECT * FROM orgOrganisation").Rows.Count
        Dim messages = Answerer.Run(Sub(a) a.OnForm(Of frmOrganisationEdit)(Sub(f)
                                                                              f.txtDescriptive.Text = ""
                                                                              ' OK with an empty name gives the message and leaves
                                                                              ' the dialog open. Cancel is then needed to close
                                                                              ' it, or the modal dialog would never return.
                                                                              f.btnOK.PerformClick()
                                                                              f.btnCancel.PerformClick()
                                                                          End Sub),
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            SelectNode(frm, "OR1")
                                            frm.mnuMainNewOrganisation.PerformClick()
                                        End Using
                                    End Sub)
        ' Messages are trimmed before comparison, so surrounding white space in the text does not
        ' matter.
        Assert.Equal({"A name for the organisation must be entered."}, messages.Select(Function(m) m.Trim()))
        Assert.Equal(before, mDb.Query("SELECT * FROM orgOrganisation").Rows.Count)
    End Sub

    <Fact>
    Public Sub NewProgrammeAndSubProgrammeLandUnderTheirParents()
        Dim org As Integer = NewOrg("Harbour Division", 1)
        ' The programme selected before: a sub-programme, whose parents a new programme must not take.
        Dim other As Integer = CInt(mDb.Execute("INSERT INTO prgProgramme (prgProgrammeName, prgProgrammeCode, prgProgParentOrgID, prgProgSubProgramme, prgProgParentProgID, prgProgDisabled, prgProgFundingDetails) VALUES ('Old', 'O', 0, 1, 999, 0, 'Old funds'); SELECT @@IDENTITY"))
        Dim progTree As TreeNode = Nothing, reloaded As TreeNode = Nothing
        Dim ans As Answerer = Nothing
        ' The first action hands over the answerer, which is kept so that each dialog answer can
        ' be queued just before the click that opens it.
        Dim messages = Answerer.Run(Sub(a) ans = a,
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            Velvidex.mintCurrentProgId = other
                                            ' Each answer fills in the name, sets the code to "C-"
                                            ' followed by the name, and presses Next on the next
                                            ' frmProgNew dialog.
                                            Dim answer = Sub(name As String) ans.OnForm(Of frmProgNew)(Sub(f)
                                                                                                                      f.txtProgName.Text = name
                                                                                                                      f.txtProgCode.Text = "C-" & name
                                                                                                                      f.btnNext.PerformClick()
                                                                                                                  End Sub)
                                            answer("Quay Programme")
                                            SelectNode(frm, "OR" & org)
                                            frm.mnuMainNewProg.PerformClick()
                                            ' After the programme is created, the current
                                            ' programme id holds the new programme's id. That id
                                            ' is used to select the new node, which becomes the
                                            ' sub-programme's parent.
                                            SelectNode(frm, "PG" & Velvidex.mintCurrentProgId)
                                            answer("Quay Works")
                                            frm.mnuMainNewSubProg.PerformClick()
                                            progTree = FindNode(frm.tvwMainLeft.Nodes, "OR" & org)
                                        End Using
                                        ' After a restart the tree is loaded from the database.
                                        Using frm As frmMain = mDb.StartMain()
                                            ' A second window is built only from the database, so
                                            ' the checks below compare its tree with the one built
                                            ' while editing.
                                            reloaded = FindNode(frm.tvwMainLeft.Nodes, "OR" & org)
                                        End Using
                                    End Sub)
        Dim prog As DataRow = mDb.Query("SELECT * FROM prgProgramme WHERE prgProgrammeName = 'Quay Programme'").Rows(0)
        Dim subProg As DataRow = mDb.Query("SELECT * FROM prgProgramme WHERE prgProgrammeName = 'Quay Works'").Rows(0)
        ' The new programme sits under the organisation with parent programme 0 and flag 0. It
        ' takes neither the 999 parent nor the sub-programme flag of the old current programme.
        Assert.Equal({org, 0, 0}, {CInt(prog("prgProgParentOrgID")), CInt(prog("prgProgParentProgID")), CInt(prog("prgProgSubProgramme"))})
        ' Funding details may be null or empty, but they must not be the old programme's funding.
        Assert.True(IsDBNull(prog("prgProgFundingDetails")) OrElse CStr(prog("prgProgFundingDetails")) = "")
        ' The sub-programme has organisation 0, the new programme as its parent and a
        ' sub-programme flag of 1.
        Assert.Equal({0, CInt(prog("prgProgrammeId")), 1}, {CInt(subProg("prgProgParentOrgID")), CInt(subProg("prgProgParentProgID")), CInt(subProg("prgProgSubProgramme"))})
        Assert.Equal("C-Quay Works", subProg("prgProgrammeCode"))
        ' The same two-level shape is required in the live tree and in the reloaded tree.
        For Each progNode As TreeNode In {progTree.Nodes(0), reloaded.Nodes(0)}
            Assert.Equal({"PG" & prog("prgProgrammeId").ToString, "Quay Programme"}, {CStr(progNode.Tag), progNode.Text})
            Assert.Equal({"PG" & subProg("prgProgrammeId").ToString, "Quay Works"}, {CStr(progNode.Nodes(0).Tag), progNode.Nodes(0).Text})
        Next
        Assert.Equal({"New Programme : 'Quay Programme' has been initialised.", "New Programme : 'Quay Works' has been initialised."}, messages)
    End Sub

    <Fact>
    Public Sub NewProjectSubProjectAndInitiativeLandUnderTheirParents()
        Dim org As Integer = NewOrg("Fleet Division", 1)
        Dim prog As Integer = CInt(mDb.Execute("INSERT INTO prgProgramme (prgProgrammeName, prgProgrammeCode, prgProgParentOrgID, prgProgSubProgramme, prgProgParentProgID, prgProgDisabled) VALUES ('Fleet Renewal', 'FR', @p0, 0, 0, 0); SELECT @@IDENTITY", org))
        ' The project selected before: under an organisation, with a director and notes a new project must not take.
        Dim other As Integer = CInt(mDb.Execute("INSERT INTO prjProject (prjProjectName, prjProjectCode, prjProjectParentProgID, prjProjectParentOrgID, prjProjectParentProjectID, prjProjectSubProject, prjProjectInitiative, prjProjectDisabled, prjProjectDirector, prjProjectDependencyNotes) VALUES ('Old', 'O', 0, @p0, 77, 0, 0, 0, 5, 'old notes'); SELECT @@IDENTITY", org))
        Dim tree As TreeNodeCollection = Nothing
        Dim ans As Answerer = Nothing
        Dim messages = Answerer.Run(Sub(a) ans = a,
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            Velvidex.mintCurrentProjectId = other
                                            Dim answer = Sub(name As String) ans.OnForm(Of frmProjectNew)(Sub(f)
                                                                                                                         f.txtProjectName.Text = name
                                                                                                                         f.txtProjectCode.Text = "R-" & name
                                                                                                                         f.btnNext.PerformClick()
                                                                                                                     End Sub)
                                            SelectNode(frm, "PG" & prog)
                                            answer("Tug")
                                            frm.mnuMainNewProject.PerformClick()
                                            ' The current project id now points at Tug, so Tug's
                                            ' node becomes the sub-project's parent.
                                            SelectNode(frm, "PJ" & Velvidex.mintCurrentProjectId)
                                            answer("Tug Engines")
                                            frm.mnuMainNewSubProject.PerformClick()
                                            ' The initiative is created under the organisation
                                            ' node, not under a project or programme.
                                            SelectNode(frm, "OR" & org)
                                            answer("Crew Training")
                                            frm.mnuMainNewInitiative.PerformClick()
                                            tree = frm.tvwMainLeft.Nodes
                                        End Using
                                    End Sub)
        Dim q = Function(name As String) mDb.Query("SELECT * FROM prjProject WHERE prjProjectName = @p0", name).Rows(0)
        ' The five values compared are the parent organisation, parent programme, parent project,
        ' sub-project flag and initiative flag, in that order.
        Dim parents = Function(r As DataRow) {CInt(r("prjProjectParentOrgID")), CInt(r("prjProjectParentProgID")), CInt(r("prjProjectParentProjectID")), CInt(r("prjProjectSubProject")), CInt(r("prjProjectInitiative"))}
        Dim tug As DataRow = q("Tug"), engines As DataRow = q("Tug Engines"), crew As DataRow = q("Crew Training")
        ' Tug hangs only from the programme. Engines hangs only from Tug with the sub-project flag
        ' set. Crew Training hangs only from the organisation with the initiative flag set.
        Assert.Equal({0, prog, 0, 0, 0}, parents(tug))
        Assert.Equal({0, 0, CInt(tug("prjProjectId")), 1, 0}, parents(engines))
        Assert.Equal({org, 0, 0, 0, 1}, parents(crew))
        Assert.Equal({"R-Tug", "R-Tug Engines", "R-Crew Training"}, {tug("prjProjectCode"), engines("prjProjectCode"), crew("prjProjectCode")})
        Assert.True(IsDBNull(tug("prjProjectDependencyNotes")) OrElse CStr(tug("prjProjectDependencyNotes")) = "")
        ' A null director counts as 0. The check only requires that director 5 from the old
        ' project was not carried over.
        Assert.NotEqual(5, If(IsDBNull(tug("prjProjectDirector")), 0, CInt(tug("prjProjectDirector"))))
        ' The tree tags show the node kinds: "PG" for a programme, "PJ" for a project or
        ' sub-project, "PI" for an initiative and "OR" for an organisation.
        Assert.Equal("PG" & prog, CStr(FindNode(tree, "PJ" & tug("prjProjectId").ToString).Parent.Tag))
        Assert.Equal("PJ" & tug("prjProjectId").ToString, CStr(FindNode(tree, "PJ" & engines("prjProjectId").ToString).Parent.Tag))
        Assert.Equal("OR" & org, CStr(FindNode(tree, "PI" & crew("prjProjectId").ToString).Parent.Tag))
        Assert.Equal({"New Project : 'Tug' has been initialised.", "New Project : 'Tug Engines' has been initialised.", "New Initiative : 'Crew Training' has been initialised."}, messages)
    End Sub

    <Fact>
    Public Sub MovedInitiativeHasItsNewParentAndKeepsItsCode()
        Dim fromOrg As Integer = NewOrg("West Yard", 1)
        Dim toOrg As Integer = NewOrg("East Yard", 1)
        Dim ini As Integer = CInt(mDb.Execute("INSERT INTO prjProject (prjProjectName, prjProjectCode, prjProjectParentProgID, prjProjectParentOrgID, prjProjectParentProjectID, prjProjectSubProject, prjProjectInitiative, prjProjectDisabled) VALUES ('Safety Drive', 'INI-7', 0, @p0, 0, 0, 1, 0); SELECT @@IDENTITY", fromOrg))
        Dim parentTag As String = Nothing
        Dim messages = Answerer.Run(Sub(a)
                                        a.OnForm(Of frmWelleRioTreeEdit)(Sub(f)
                                                                             ' Find Parent opens frmOrganisationSelect as a
                                                                             ' dialog nested inside the edit dialog, and the
                                                                             ' second answer handles it. OK is pressed only after
                                                                             ' that dialog returns.
                                                                             f.btnParentFind.PerformClick()
                                                                             f.btnOK.PerformClick()
                                                                         End Sub)
                                        a.OnForm(Of frmOrganisationSelect)(Sub(f)
                                                                               ' Setting SelectedNode directly chooses East Yard as
                                                                               ' the new parent.
                                                                               f.tvwOrganisation.SelectedNode = FindNode(f.tvwOrganisation.Nodes, "OR" & toOrg)
                                                                               f.btnOK.PerformClick()
                                                                           End Sub)
                                    End Sub,
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            PointAt(frm, "PI" & ini)
                                            frm.mnuTreeviewMove.PerformClick()
                                            ' The initiative's node must have moved under East
                                            ' Yard in the live tree, without the tree being
                                            ' reloaded.
                                            parentTag = CStr(FindNode(frm.tvwMainLeft.Nodes, "PI" & ini).Parent.Tag)
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        Dim row As DataRow = mDb.Query("SELECT * FROM prjProject WHERE prjProjectId = @p0", ini).Rows(0)
        Assert.Equal(toOrg, CInt(row("prjProjectParentOrgID")))
        ' The move changes only the parent. The code stays "INI-7".
        Assert.Equal("INI-7", row("prjProjectCode"))
        Assert.Equal("OR" & toOrg, parentTag)
    End Sub

    <Fact>
    Public Sub DeletedLevelAndItsMeetingsAreGone()
        Dim org As Integer = NewOrg("Old Depot", 1)
        Dim kept As Integer = NewOrg("New Depot", 1)
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            ' Meetings recorded after the tree was built, so the level shows no children.
                                            For Each level As Integer In {org, kept}
                                                Dim seq As Integer = CInt(mDb.Execute("INSERT INTO mtgMeetingSequence (mtgMeetingLevel, mtgMeetingLevelId, mtgMeetingTitle, mtgSequenceDisabled) VALUES ('ORG', @p0, 'Depot Board', 0); SELECT @@IDENTITY", level))
                                                Dim mtg As Integer = CInt(mDb.Execute("INSERT INTO mtgMeetingMinutes (mtgMeetingSequenceId, mtgMeetingCode) VALUES (@p0, 'M1'); SELECT @@IDENTITY", seq))
                                                mDb.Execute("INSERT INTO mtgMeetingAttendee (mtgMeetingId, mtgAttendeeId) VALUES (@p0, 1)", mtg)
                                                mDb.Execute("INSERT INTO mtgMeetingAction (mtgMeetingSequenceId, mtgMeetingId, mtgActionCode) VALUES (@p0, @p1, 'A1')", seq, mtg)
                                            Next
                                            PointAt(frm, "OR" & org)
                                            ' The tree menu acts on the node whose position
                                            ' PointAt stored.
                                            frm.mnuTreeviewDelete.PerformClick()
                                            Assert.Null(FindNode(frm.tvwMainLeft.Nodes, "OR" & org))
                                        End Using
                                    End Sub)
        Assert.Equal({"Organisation level Old Depot has been deleted."}, messages)
        Assert.Empty(mDb.Query("SELECT * FROM orgOrganisation WHERE orgOrganisationId = @p0", org).Rows)
        Assert.Empty(mDb.Query("SELECT * FROM mtgMeetingSequence WHERE mtgMeetingLevelId = @p0", org).Rows)
        ' Only the kept level's meeting remains.
        Assert.Equal(1, mDb.Query("SELECT * FROM mtgMeetingMinutes").Rows.Count)
        Assert.Equal(1, mDb.Query("SELECT * FROM mtgMeetingAttendee").Rows.Count)
        Assert.Equal(1, mDb.Query("SELECT * FROM mtgMeetingAction").Rows.Count)
        Assert.Single(mDb.Query("SELECT * FROM orgOrganisation WHERE orgOrganisationId = @p0", kept).Rows)
    End Sub

    <Fact>
    Public Sub TreeMenuOffersNoDeleteForALevelWithChildren()
        Dim org As Integer = NewOrg("Busy Yard", 1)
        NewOrg("Busy Yard Stores", org)
        Dim offered As New List(Of Boolean)
        Answerer.Run(Sub()
                         Using frm As frmMain = mDb.StartMain()
                             For Each tag As String In {"OR" & org, "OR1"}
                                 PointAt(frm, tag)
                                 ' OnPopup is protected, so it is called by reflection. This runs
                                 ' the menu's popup handling, which sets each item's visibility as
                                 ' opening the menu would.
                                 GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.cmuTreeviewMain, {EventArgs.Empty})
                                 offered.Add(frm.mnuTreeviewDelete.Visible)
                             Next
                         End Using
                     End Sub)
        ' Delete is hidden both for the level with a child organisation and for the root level
        ' "OR1".
        Assert.Equal({False, False}, offered)
    End Sub

    <Fact>
    Public Sub PersonsRateAndEmailAreSaved()
        ' The person is added as retired with a rate of 10. The test expects the edit to keep the
        ' retired flag and replace only the rate and the email address.
        Dim person As Integer = CInt(mDb.Execute("INSERT INTO mntPersonnel (mntPersonSurname, mntPersonForenames, mntPersonRetired, mntPersonInternalRate) VALUES ('Brown', 'Ann', 1, 10); SELECT @@IDENTITY"))
        Dim messages = Answerer.Run(Sub(a)
                                        a.OnForm(Of frmPersonnelSelect)(Sub(f)
                                                                            ' The list item is found by its Tag, which holds the
                                                                            ' person id as text.
                                                                            Dim item = f.lvwPersonnelSelect.Items.Cast(Of ListViewItem).First(Function(i) CStr(i.Tag) = CStr(person))
                                                                            item.Selected = True
                                                                            ' Edit opens frmPersonnelDetails, which the second
                                                                            ' answer fills in, before OK closes the selection
                                                                            ' dialog.
                                                                            f.btnPersonnelEdit.PerformClick()
                                                                            f.btnOK.PerformClick()
                                                                        End Sub)
                                        a.OnForm(Of frmPersonnelDetails)(Sub(f)
                                                                             f.ntxStandardRate.Text = "45.50"
                                                                             f.txtContactEmail.Text = "ann.brown@example.org"
                                                                             f.btnOK.PerformClick()
                                                                         End Sub)
                                    End Sub,
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            frm.mnuMainPersonnel.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        Dim row As DataRow = mDb.Query("SELECT * FROM mntPersonnel WHERE mntPersonId = @p0", person).Rows(0)
        ' The text "45.50" is stored as the decimal 45.5.
        Assert.Equal(45.5D, CDec(row("mntPersonInternalRate")))
        Assert.Equal("ann.brown@example.org", row("mntPersonEmail"))
        Assert.Equal(1, CInt(row("mntPersonRetired")))
        ' The stored address must also come back through the utility lookup, not only from the
        ' table.
        Assert.Equal("ann.brown@example.org", VelvidexUtilities.GetEmailAddress(person))
    End Sub

    <Fact>
    Public Sub AuditTrailListsTheDaysMeetingRows()
        Dim insert = Sub(type As String, at As Date, details As String) mDb.Execute("INSERT INTO mntAuditTrail (mntAuditItemType, mntAuditItemID, mntAuditTable, mntAuditAction, mntAuditDetails, mntAuditDateTime, mntAuditUserId) VALUES (@p0, 1, 'mtgMeetingMinutes', 'U', @p1, @p2, 1)", type, details, at)
        ' Five rows are added. Two are meeting rows for today. One meeting row is one minute
        ' before today. One meeting row is exactly at midnight tomorrow. One programme row is for
        ' today.
        insert("MTG", Date.Today.AddMinutes(1), "early today")
        insert("MTG", Date.Today.AddHours(23).AddMinutes(58), "late today")
        insert("MTG", Date.Today.AddMinutes(-1), "yesterday")
        insert("MTG", Date.Today.AddDays(1), "tomorrow")
        insert("PRG", Date.Today.AddHours(1), "programme today")
        Dim shown As List(Of String) = Nothing
        Dim messages = Answerer.Run(Sub(a) a.OnForm(Of frmVelvidexAuditTrail)(Sub(f)
                                                                                ' Sub-item 5 is the column read as the audit details
                                                                                ' text.
                                                                                shown = f.lvwAuditTrail.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(5).Text).ToList()
                                                                                f.btnOK.PerformClick()
                                                                            End Sub),
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            frm.mnuMainAudit.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        ' Only today's meeting rows are listed, newest first. The row one minute before midnight
        ' and the row at exactly midnight tomorrow are both left out, so the day runs from today's
        ' midnight up to, but not including, tomorrow's. The programme row is excluded by its
        ' type.
        Assert.Equal({"late today", "early today"}, shown)
    End Sub

    <Fact>
    Public Sub UserMaintenanceStartsWithTheUsersCredentials()
        Dim started As Process = Nothing
        ' Any trailing separator is trimmed and one is added back, so the folder ends with exactly
        ' one separator.
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain("1", "changeme")
                                            ' The program folder: here the test's own, where the build copied user maintenance.
                                            Velvidex.mstrApplicationPath = folder
                                            ' Process ids are recorded before the click, so that
                                            ' only a process started by the click can match.
                                            Dim before As New HashSet(Of Integer)(Process.GetProcesses().Select(Function(p) p.Id))
                                            frm.mnuMainUserMaint.PerformClick()
                                            ' The test polls up to 50 times at 100 milliseconds,
                                            ' about five seconds in all, for a new process whose
                                            ' command line names the user maintenance program.
                                            For i As Integer = 1 To 50
                                                started = Process.GetProcesses().FirstOrDefault(Function(p) Not before.Contains(p.Id) AndAlso CommandLine(p.Id).Contains("WelleRio User Maintenance.exe"))
                                                If started IsNot Nothing Then Exit For
                                                Threading.Thread.Sleep(100)
                                            Next
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        Assert.NotNull(started)
        Try
            ' In /proc the command line separates its arguments with NUL characters, so splitting
            ' on ChrW(0) gives the separate arguments.
            Dim args As String() = CommandLine(started.Id).Split(ChrW(0))
            ' The program path must be the folder set in mstrApplicationPath followed by the
            ' program's file name.
            Assert.Equal(folder & "WelleRio User Maintenance.exe", args.First(Function(s) s.EndsWith("WelleRio User Maintenance.exe")))
            Assert.Contains("/user=1", args)
            Assert.Contains("/pwd=changeme", args)
        Finally
            ' The started program is killed even if an assertion fails, so it does not outlive the
            ' test.
            started.Kill()
        End Try
    End Sub

    Private Shared Function CommandLine(pid As Integer) As String
        Try
            ' The text is read from the Linux process file system. For a process that has exited,
            ' or where no such file can be read, an empty string is returned, which never matches.
            Return IO.File.ReadAllText("/proc/" & pid & "/cmdline")
        Catch
            Return ""
        End Try
    End Function
End Class
