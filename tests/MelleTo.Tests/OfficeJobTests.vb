Option Strict Off

''' <summary>
''' The Word and Outlook jobs of the main window (minutes document, distribution, task assignment,
''' Check Outlook, the Word reports), run through frmMain's own buttons behind the licence check
''' and checked through what the Office stand-ins write into WELLERIO_OFFICE_OUT.
''' </summary>
Public Class OfficeJobTests
    Implements IClassFixture(Of MainDb)

    Private ReadOnly mDb As MainDb
    Private ReadOnly mOut As String

    ''' <summary>xunit makes one instance per test: each test gets a fresh office folder.</summary>
    Public Sub New(db As MainDb)
        ' The fixture is shared by every test in the class, so tests keep their data apart by
        ' creating their own minute, people and actions rather than by clearing tables between
        ' tests.
        mDb = db
        ' The folder name is "mellento-office-" followed by the first eight hex digits of a new
        ' GUID. Because the folder is new, each test's Written lookups see only the files that
        ' test caused.
        mOut = IO.Path.Combine(IO.Path.GetTempPath(), "mellento-office-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(mOut)
        ' The variable is set for the whole process, not for this instance. Any code run after
        ' this constructor writes its Office output into this test's folder.
        Environment.SetEnvironmentVariable("WELLERIO_OFFICE_OUT", mOut)
    End Sub

    ''' <summary>The texts the stand-ins wrote under a prefix (word, mail, task), in file order.</summary>
    Private Function Written(prefix As String) As String()
        ' Files are sorted by path length and then by name, so numbered files come out in numeric
        ' order. For example, "word-2.txt" is shorter than "word-10.txt" and so comes first. Plain
        ' name order would put "word-10.txt" before "word-2.txt".
        Return IO.Directory.GetFiles(mOut, prefix & "-*.txt").OrderBy(Function(f) f.Length).ThenBy(Function(f) f).Select(Function(f) IO.File.ReadAllText(f)).ToArray()
    End Function

    Private Function NewPerson(surname As String, email As String) As Integer
        ' The report initials are the first two letters of the surname in upper case, so "Moss"
        ' gives "MO". The surname must therefore have at least two characters. Every person added
        ' here is named Ann, has a rate of 50, and is not external, management or retired.
        ' @@IDENTITY returns the new id.
        Return CInt(mDb.Execute("INSERT INTO mntPersonnel (mntPersonSurname, mntPersonForenames, mntPersonReportInitials, mntPersonEmail, mntPersonExternal, mntPersonManagement, mntPersonRetired, mntPersonInternalRate) VALUES (@p0, 'Ann', @p1, @p2, 0, 0, 0, 50); SELECT @@IDENTITY", surname, surname.Substring(0, 2).ToUpper(), email))
    End Function

    Private Function NewAction(ids As Integer(), code As String, details As String, owner As Integer, target As Date) As Integer
        ' ids(0) fills the sequence column and ids(1) the meeting column. Each action is added
        ' with priority 'H', status 'O' and action date 2 March 2026, so only the code, details,
        ' owner and target date vary.
        Return CInt(mDb.Execute("INSERT INTO mtgMeetingAction (mtgMeetingSequenceId, mtgMeetingId, mtgActionCode, mtgActionDetails, mtgActionPriority, mtgActionStatus, mtgActionOwner, mtgActionDate, mtgActionTargetDate) VALUES (@p0, @p1, @p2, @p3, 'H', 'O', @p4, @p5, @p6); SELECT @@IDENTITY",
                                ids(0), ids(1), code, details, owner, #3/2/2026#, target))
    End Function

    Private Sub NewTask(ids As Integer(), action As Integer, details As String, target As Date)
        ' The new task belongs to person 1, who also assigned it. It is linked to the sequence
        ' (ids(0)), the meeting (ids(1)) and, through tskChildTableItemId, to the action id.
        mDb.Execute("INSERT INTO tskTaskList (tskPersonId, tskAssociatedType, tskAssociatedId, tskTableType, tskTableItemId, tskChildTableItemId, tskAssignedDate, tskTargetDate, tskAssignedBy, tskTaskCompleted, tskTaskPriority, tskTaskDetails, tskTaskType) VALUES (1, 'MTG', @p0, 'A', @p1, @p2, @p3, @p4, 1, 0, 'H', @p5, 19)",
                    ids(0), ids(1), action, #3/2/2026#, target, details)
    End Sub

    <Fact>
    Public Sub MinutesDocumentHoldsTitleAttendeesAndActions()
        ' NewMinute returns the sequence id first and the meeting id second. The rest of the test
        ' reads them in that order.
        Dim ids As Integer() = mDb.NewMinute("Ferry Board")
        Dim moss As Integer = NewPerson("Moss", "moss@example.org")
        mDb.NewAttendee(ids(1), moss, 1, 0)
        Dim f1 As Integer = NewAction(ids, "F1", "Paint the hull", moss, #4/1/2026#)
        NewAction(ids, "F2", "Check the ramp", 1, #4/2/2026#)
        ' The update row has a meeting id of 0 but is still expected under F1 in the document,
        ' where it is tied by the action id and the sequence.
        mDb.Execute("INSERT INTO mtgMeetingActionUpdate (mtgActionId, mtgMeetingId, mtgMeetingSequenceId, mtgActionUpdateDate, mtgActionUpdateDetails) VALUES (@p0, 0, @p1, @p2, 'Paint ordered')", f1, ids(0), #3/9/2026#)
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            ' The Actions tab is selected before the click, as a
                                            ' user would have it open.
                                            frm.tabMinutesActions.SelectedTab = frm.tbpActions
                                            frm.btnGenerateMinutesDocument.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        ' Assert.Single only holds because the folder is new to this test: exactly one Word
        ' document must have been written.
        Dim doc As String = Assert.Single(Written("word"))
        Assert.Contains("Ferry Board - Fer-1", doc)
        ' No actual times are ticked: the header shows the expected ones.
        Assert.Contains("(9:00am to 10:30am)", doc)
        ' The attendee table text is matched exactly as the generated document spells it.
        Assert.Contains("[table: Atendees: | Ann Moss ||", doc)
        ' The F1 line is tab-separated: the code, then the details with the 9 March update
        ' appended after "¶", then Moss's initials MO, then status 'O' shown as "Open", then the 1
        ' April target written day first.
        Assert.Contains("F1" & vbTab & "Paint the hull ¶ 09/03/2026: Paint ordered" & vbTab & "MO" & vbTab & "Open" & vbTab & "01/04/2026", doc)
        Assert.Contains("F2" & vbTab & "Check the ramp", doc)
    End Sub

    ''' <summary>Distribute on the sequence's first minute, answering the file dialog with a file written there.</summary>
    Private Function Distribute(seq As Integer, file As String) As List(Of String)
        ' The file has to exist and carry content, because the mail lists it as its attachment.
        IO.File.WriteAllText(file, "minutes")
        Return Answerer.Run(Sub()
                                Using frm As frmMain = mDb.StartMain()
                                    OpenMinute(frm, seq)
                                    frm.tabMinutesActions.SelectedTab = frm.tbpActions
                                    ' The answer is queued before the click, because the file
                                    ' dialog opens modally inside the button's handler.
                                    AnswerFileDialog(file)
                                    frm.btnDistributeMinutes.PerformClick()
                                End Using
                            End Sub)
    End Function

    <Fact>
    Public Sub DistributionMailGoesToTheFlaggedAttendeesWithTheFile()
        Dim ids As Integer() = mDb.NewMinute("Tug Board")
        ' The last two arguments are the attendee's two flags. Lowe is added with (1, 0), Hart
        ' with (0, 1) and Kemp with (0, 0).
        mDb.NewAttendee(ids(1), NewPerson("Lowe", "lowe@example.org"), 1, 0)
        mDb.NewAttendee(ids(1), NewPerson("Hart", "hart@example.org"), 0, 1)
        mDb.NewAttendee(ids(1), NewPerson("Kemp", "kemp@example.org"), 0, 0)
        Dim file As String = IO.Path.Combine(mOut, "Tug minutes.doc")
        Dim messages = Distribute(ids(0), file)
        Assert.Empty(messages)
        ' The mail text is split on line feeds, one header per line.
        Dim mail As String() = Assert.Single(Written("mail")).Split(ChrW(10))
        ' Either flag puts an attendee on the To line, and Kemp with neither is left out. Hart is
        ' listed before Lowe even though Lowe was added first. The subject carries the minute's
        ' date, code and title. Only the first four lines are compared.
        Assert.Equal({"Action: Display", "To: hart@example.org; lowe@example.org", "Subject: Meeting Minutes 2nd March 2026 (Tug-1) Tug Board", "Attachment: " & file}, mail.Take(4))
    End Sub

    <Fact>
    Public Sub DistributingWithNoAttendeeFlaggedIsRefused()
        Dim ids As Integer() = mDb.NewMinute("Tow Board")
        mDb.NewAttendee(ids(1), NewPerson("Ince", "ince@example.org"), 0, 0)
        Dim file As String = IO.Path.Combine(mOut, "Tow minutes.doc")
        Dim messages = Distribute(ids(0), file)
        ' With the only attendee carrying neither flag, the one message returned is the refusal.
        Assert.Equal({"No attendee recipients selected for distribution list."}, messages)
    End Sub

    <Fact>
    Public Sub AssignedActionBecomesATaskAndIsMailedToItsOwner()
        Dim ids As Integer() = mDb.NewMinute("Buoy Board")
        Dim owner As Integer = NewPerson("Reed", "reed@example.org")
        Dim action As Integer = NewAction(ids, "B1", "Relight the buoys", owner, #4/10/2026#)
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            frm.tabMinutesActions.SelectedTab = frm.tbpActions
                                            ' Selecting the item does not raise the list's click
                                            ' handler, so the test calls that handler directly.
                                            ' This makes the form take B1 as the current action
                                            ' before Assign is clicked.
                                            frm.lvwActionsList.Items(0).Selected = True
                                            Handler(frm, "lvwActionsListClick", frm.lvwActionsList, EventArgs.Empty)
                                            frm.btnAssignActionTask.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Equal({"Meeting Action review details assigned."}, messages)
        ' The task is found through its child item id, which is the action id given to the
        ' assignment.
        Dim task As DataRow = Assert.Single(mDb.Query("SELECT tskPersonId, tskAssociatedType, tskAssociatedId, tskTableItemId, tskTaskDetails FROM tskTaskList WHERE tskChildTableItemId = @p0", action).Rows.Cast(Of DataRow))
        ' Values are compared as strings, so the test does not depend on the numeric types the
        ' DataRow holds. The expected values are the owner, "MTG", the sequence id and the meeting
        ' id, in that order.
        Assert.Equal({owner.ToString, "MTG", ids(0).ToString, ids(1).ToString}, task.ItemArray.Take(4).Select(Function(v) v.ToString()))
        ' Only the start and end of the details are fixed. The text between the brackets is not
        ' checked.
        Assert.StartsWith("Ref: B1 (", task(4).ToString)
        Assert.EndsWith("): Relight the buoys", task(4).ToString)
        Dim mail As String = Assert.Single(Written("mail"))
        ' The header lines are separated by vbLf. The task goes to the action's owner, not to the
        ' person who assigned it.
        Assert.StartsWith("Action: Display" & vbLf & "To: reed@example.org" & vbLf & "Subject: Meeting Action Assignment" & vbLf, mail)
        Assert.Contains("- Action reference: B1", mail)
    End Sub

    <Fact>
    Public Sub CalendarEntryAttendeesBecomeTheMinutesAttendees()
        Dim ids As Integer() = mDb.NewMinute("Quay Board")
        Dim pike As Integer = NewPerson("Pike", "pike@example.org")
        Dim cole As Integer = NewPerson("Cole", "cole@example.org")
        Dim dunn As Integer = NewPerson("Dunn", "dunn@example.org")
        mDb.NewAttendee(ids(1), dunn, 1, 0)
        ' The file holds two entries for 2 March. The 10:00 entry has another title. The 09:00
        ' Quay Board entry lists Dunn, Pike, Cole and one address that belongs to no person.
        IO.File.WriteAllText(IO.Path.Combine(mOut, "calendar.txt"),
                             "2026-03-02 10:00" & vbTab & "Other meeting" & vbTab & "" & vbTab & "" & vbTab & "dunn@example.org" & vbLf &
                             "2026-03-02 09:00" & vbTab & "Quay Board" & vbTab & "Pike; Cole" & vbTab & "" & vbTab & "dunn@example.org;pike@example.org;cole@example.org;guest@example.org" & vbLf)
        Dim attendees As String() = Nothing
        Dim cell As DataGridCell
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            ' A date picked in the box keeps the picker's time of day.
                                            frm.dtpMeetingDate.Value = #3/2/2026 11:15:00 AM#
                                            frm.btnCheckOutlook.PerformClick()
                                            ' The attendee ids are read straight after Check
                                            ' Outlook, before anything is saved.
                                            attendees = DirectCast(frm.dtgMeetingAttendees.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("mtgAttendeeID").ToString).ToArray()
                                            ' A cell is set on the grid after Check Outlook has
                                            ' reloaded it, to check that the grid still takes and
                                            ' keeps a current cell.
                                            frm.dtgMeetingAttendees.CurrentCell = New DataGridCell(0, 1)
                                            cell = frm.dtgMeetingAttendees.CurrentCell
                                            ' Moving focus to Save first copies a real mouse
                                            ' click, which takes focus off the grid before the
                                            ' Click handler runs.
                                            frm.btnSave.Focus()
                                            frm.btnSave.PerformClick()
                                        End Using
                                    End Sub)
        ' The two messages arrive in order. Each address that could not be matched is followed by
        ' ", ", including the last one.
        Assert.Equal({"Meeting attendance records have been updated with MS Outlook details." & vbNewLine & "Following attendees could not be matched with welleRio personnel - " & vbNewLine & "guest@example.org, ", "Meeting details have been saved."}, messages)
        ' Dunn stays first as the existing attendee, and Pike and Cole follow in calendar order.
        ' The guest address adds no row.
        Assert.Equal({dunn.ToString, pike.ToString, cole.ToString}, attendees)
        Assert.Equal(New DataGridCell(0, 1), cell)
        Dim stored As DataTable = mDb.Query("SELECT mtgAttendeeId FROM mtgMeetingAttendee WHERE mtgMeetingId = @p0 ORDER BY mtgAttendeeId", ids(1))
        ' In the database the rows come back ordered by id, so Pike, Cole and Dunn follow the
        ' order in which the people were created.
        Assert.Equal({pike.ToString, cole.ToString, dunn.ToString}, stored.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
    End Sub

    <Fact>
    Public Sub CheckOutlookWithNoCalendarEntryIsRefused()
        Dim ids As Integer() = mDb.NewMinute("Slip Board")
        ' The entry has the right title but is dated 3 March, a day after the minute, so no
        ' calendar entry is found for the meeting.
        IO.File.WriteAllText(IO.Path.Combine(mOut, "calendar.txt"), "2026-03-03 09:00" & vbTab & "Slip Board" & vbTab & "" & vbTab & "" & vbTab & "admin@example.org" & vbLf)
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            frm.btnCheckOutlook.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Equal({"Could not retrieve Outlook details for this meeting."}, messages)
    End Sub

    ''' <summary>The one Word document a report menu builds, with no message on the way.</summary>
    Private Function Report(menu As Func(Of frmMain, MenuItem)) As String
        ' The callback picks which menu item to click, so one helper serves every report menu.
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            menu(frm).PerformClick()
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        Return Assert.Single(Written("word"))
    End Function

    <Fact>
    Public Sub TaskListReportListsTheUsersOpenTasks()
        Dim ids As Integer() = mDb.NewMinute("Crane Board")
        NewTask(ids, NewAction(ids, "C1", "Grease the jib", 1, #4/1/2026#), "Ref: C1: Grease the jib", #4/1/2026#)
        ' One target is fixed on 1 April 2026 and the other is 20 days from today. The test
        ' expects both tasks, so this report does not filter by target date.
        NewTask(ids, NewAction(ids, "C2", "Test the brake", 1, Date.Today.AddDays(20)), "Ref: C2: Test the brake", Date.Today.AddDays(20))
        Dim doc As String = Report(Function(f) f.mnuPrintTasks)
        Assert.Contains("Ref: C1: Grease the jib", doc)
        Assert.Contains("Ref: C2: Test the brake", doc)
    End Sub

    <Fact>
    Public Sub OverdueReportListsOnlyTasksPastTheirTargetDate()
        Dim ids As Integer() = mDb.NewMinute("Sluice Board")
        ' Both targets are set relative to today, three days past and five days ahead. This keeps
        ' the overdue split the same whatever day the test runs.
        NewTask(ids, NewAction(ids, "S1", "Clear the sluice", 1, Date.Today.AddDays(-3)), "Ref: S1", Date.Today.AddDays(-3))
        NewTask(ids, NewAction(ids, "S2", "Paint the gate", 1, Date.Today.AddDays(5)), "Ref: S2", Date.Today.AddDays(5))
        Dim doc As String = Report(Function(f) f.mnuMainReportsMeetingTasks)
        Assert.Contains("Clear the sluice", doc)
        ' The overdue line is tab-separated, in the order meeting title, action code, details.
        Assert.Contains("Sluice Board" & vbTab & "S1" & vbTab & "Clear the sluice", doc)
        Assert.DoesNotContain("Paint the gate", doc)
    End Sub

    ''' <summary>Reports 1 and 2 open the modeless date-range form; Generate builds the report for that range.</summary>
    Private Function MeetingOverview(menu As Func(Of frmMain, MenuItem)) As String()
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            menu(frm).PerformClick()
                                            ' The date-range form is modeless, so the click
                                            ' returns with the form still open, and the form is
                                            ' found among the open forms. Single requires that
                                            ' exactly one such form is open.
                                            Using f As frmWelleRioReports = Application.OpenForms.OfType(Of frmWelleRioReports).Single()
                                                ' The range from 1 to 3 March 2026 brackets the
                                                ' minute's 2 March date.
                                                f.dtpStartDate.Value = #3/1/2026#
                                                f.dtpEndDate.Value = #3/3/2026#
                                                f.btnOK.PerformClick()
                                            End Using
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        ' All Word files are returned, and the caller asserts that there is exactly one.
        Return Written("word")
    End Function

    <Fact>
    Public Sub ProgrammeMeetingOverviewListsTheMeetingsInTheRange()
        Dim ids As Integer() = mDb.NewMinute("Pontoon Board")
        mDb.NewAttendee(ids(1), NewPerson("Vale", "vale@example.org"), 1, 0)
        ' Actual times of 9:00 to 10:30 are recorded, so the report should show a duration of 1.5
        ' hours.
        mDb.Execute("UPDATE mtgMeetingMinutes SET mtgMeetingActualStart = @p0, mtgMeetingActualEnd = @p1 WHERE mtgMeetingId = @p2", #3/2/2026 9:00:00 AM#, #3/2/2026 10:30:00 AM#, ids(1))
        Dim doc As String = Assert.Single(MeetingOverview(Function(f) f.mnuMainReportsMeetingList1))
        Assert.Contains("Programme: Pontoon Board Programme", doc)
        Assert.Contains("Pontoon Board", doc)
        Assert.Contains("1.5 hours", doc)
    End Sub

    <Fact>
    Public Sub OrganisationMeetingOverviewListsTheMeetingsAndOverdueTasks()
        ' The extra arguments put this meeting under a sub-programme rather than directly under a
        ' programme.
        Dim ids As Integer() = mDb.NewMinute("Jetty Board", "SPG", 1)
        ' The task's target is two days past, so it counts as overdue in the report.
        NewTask(ids, NewAction(ids, "J1", "Replace the planks", 1, Date.Today.AddDays(-2)), "Ref: J1", Date.Today.AddDays(-2))
        Dim doc As String = Assert.Single(MeetingOverview(Function(f) f.mnuMainReportsMeetingList2))
        ' The sub-programme's meeting is named by its programme row, both in the list and on its overdue task.
        Assert.Contains("Programme" & vbTab & "Jetty Board Programme" & vbTab & "Jetty Board" & vbTab, doc)
        Assert.Contains("Programme: Jetty Board Programme ¶ Meeting Title: Jetty Board", doc)
    End Sub
End Class
