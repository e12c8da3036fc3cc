Option Strict Off

''' <summary>
''' CalreTia's MinITTabControl jobs, run through the control as the example program wires it,
''' signed in by the main program's own start behind the licence check.
''' </summary>
Public Class TabControlTests
    Implements IClassFixture(Of MainDb)

    ''' <summary>
    ''' Database fixture shared by the class. The constructor adds a fresh person and meeting
    ''' sequence to it for each test.
    ''' </summary>
    Private ReadOnly mDb As MainDb
    ''' <summary>
    ''' A temporary output folder unique to each test instance, named with the first eight
    ''' characters of a new GUID. The tests find their one document or mail in it with Single.
    ''' </summary>
    Private ReadOnly mOfficeOut As String = IO.Path.Combine(IO.Path.GetTempPath(), "calretia-office-" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Private mPersonId As Integer
    Private mSequenceId As Integer

    Public Sub New(db As MainDb)
        mDb = db
        IO.Directory.CreateDirectory(mOfficeOut)
        ' The environment variable is process-wide, so generated documents and mails land in the
        ' folder of the most recently constructed test instance.
        Environment.SetEnvironmentVariable("WELLERIO_OFFICE_OUT", mOfficeOut)
        ' The insert and SELECT @@IDENTITY run as one batch, and Execute returns the scalar
        ' result, giving the new person's id. The person has an internal rate of 40, which the
        ' cost assertion depends on.
        mPersonId = CInt(mDb.Execute("INSERT INTO mntPersonnel (mntPersonSurname, mntPersonForenames, mntPersonReportInitials, mntPersonEmail, mntPersonInternalRate, mntPersonRetired) VALUES ('Baker', 'Anna', 'AB', @p0, 40, 0); SELECT @@IDENTITY", "anna.baker@example.org"))
        mSequenceId = CInt(mDb.Execute("INSERT INTO mtgMeetingSequence (mtgMeetingLevel, mtgMeetingLevelId, mtgMeetingTitle, mtgMeetingFrequency, mtgSequenceDisabled) VALUES ('ORG', 1, @p0, 'M', 0); SELECT @@IDENTITY", "Harbour Board"))
    End Sub

    ''' <summary>Signs in as the main program does, then shows the example's form on the sequence.</summary>
    Private Function Open() As frmTabControlExample
        ' A desk's own culture: the control's dates are shown and read back through it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        ' Runs the main program's own start so the session is signed in. Only that start's side
        ' effects are kept; the object it returns is disposed at once.
        mDb.StartMain().Dispose()
        Dim frm As New frmTabControlExample(mSequenceId)
        frm.Show()
        ' Lets pending window messages from Show be processed before the test drives the controls.
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>A new minute M1 (10:00 to 11:30) saved.</summary>
    Private Shared Sub AddMinute(frm As frmTabControlExample)
        With frm.MinIT
            .TabControl.SelectedIndex = 0
            .MinutesNew.PerformClick()
            .MeetingCode.Text = "M1"
            .MeetingActualLocation.Text = "Room 2"
            .MeetingExpectedStart.Value = Today.AddHours(10)
            ' 11.5 hours after midnight is 11:30. With the 10:00 start this gives the 1.5-hour
            ' meeting behind the 60.00 cost and the "(10:00am to 11:30am)" text.
            .MeetingExpectedEnd.Value = Today.AddHours(11.5)
            frm.btnSave.PerformClick()
        End With
    End Sub

    ''' <summary>Anna Baker added to the selected minute as attending, and saved.</summary>
    Private Shared Sub AddAttendee(frm As frmTabControlExample, intPersonId As Integer)
        With frm.MinIT
            .MinutesAttendees.SelectedValue = intPersonId.ToString
            .MinutesAttendeesAdd.PerformClick()
            ' A click focuses the grid, whose Enter starts editing its current cell.
            .MeetingAttendees.Focus()
            ' What a click on the Attended cell does.
            .MeetingAttendees.CurrentCell = New DataGridCell(0, 1)
            ' Checks that the current cell really moved to the Attended column before that cell's
            ' value is set.
            Assert.Equal(New DataGridCell(0, 1), .MeetingAttendees.CurrentCell)
            ' Sets Attended in the grid's bound table directly rather than through cell editing.
            CType(.MeetingAttendees.DataSource, DataTable).Rows(0)("mtgAttendeeAttended") = 1
            frm.btnSave.PerformClick()
        End With
    End Sub

    ''' <summary>A new action A/1 owned by Anna Baker, saved, then given an update and saved again.</summary>
    Private Shared Function AddActionWithUpdate(frm As frmTabControlExample, intPersonId As Integer) As Integer
        With frm.MinIT
            .TabControl.SelectedIndex = 1
            .ActionNew.PerformClick()
            .ActionCode.Text = "A/1"
            .ActionDescription.Text = "Order the quay survey"
            .ActionOwner.SelectedValue = intPersonId.ToString
            .ActionTarget.Value = Today.AddDays(14)
            .ActionTarget.Checked = True
            ' The first click saves the new action, after which ActionCode.Tag is read as its id.
            ' The update row is then added with that id, and the second click saves it.
            .ActionUpdate.PerformClick()
            Dim intActionId As Integer = CInt(.ActionCode.Tag)
            ' The values are added in column order: date, details, then the action id.
            CType(.ActionUpdates.DataSource, DataTable).Rows.Add(Today, "Survey quote received", intActionId)
            .ActionUpdate.PerformClick()
            Return intActionId
        End With
    End Function

    <Fact>
    Public Sub MinuteWithAttendeesIsSavedAndReloaded()
        Dim attendees As DataTable = Nothing
        Dim minutes As New List(Of String)
        Dim cost As String = ""
        ' A second person at rate 20, inserted without an email. The returned id is used as the
        ' attendee value.
        Dim second As Object = mDb.Execute("INSERT INTO mntPersonnel (mntPersonSurname, mntPersonForenames, mntPersonReportInitials, mntPersonInternalRate, mntPersonRetired) VALUES ('Cole', 'Ian', 'IC', 20, 0); SELECT @@IDENTITY")
        Dim messages = Answerer.Run(Sub()
                                        Using frm = Open()
                                            AddMinute(frm)
                                            AddAttendee(frm, mPersonId)
                                            ' A second attendee added, then removed as the grid's last row.
                                            frm.MinIT.MinutesAttendees.SelectedValue = second.ToString
                                            frm.MinIT.MinutesAttendeesAdd.PerformClick()
                                            ' Row 1 is the second attendee, the grid's last row,
                                            ' which is the row the Remove click then takes out.
                                            frm.MinIT.MeetingAttendees.CurrentCell = New DataGridCell(1, 0)
                                            frm.MinIT.MinutesAttendeesRemove.PerformClick()
                                            frm.MinIT.MeetingAttendees.CurrentCell = New DataGridCell(0, 1)
                                            Assert.Equal(New DataGridCell(0, 1), frm.MinIT.MeetingAttendees.CurrentCell)
                                            ' Closing with unsaved changes asks whether to save,
                                            ' which produces the third expected message.
                                            frm.Close()
                                        End Using
                                        Using frm = Open()
                                            For Each item As ListViewItem In frm.MinIT.MinutesList.Items
                                                minutes.Add(item.Text)
                                            Next
                                            attendees = CType(frm.MinIT.MeetingAttendees.DataSource, DataTable)
                                            cost = frm.MinIT.MeetingCost.Text
                                            frm.Close()
                                        End Using
                                    End Sub)
        ' Two saves, one after the minute and one after the attendee, then the question raised on
        ' close.
        Assert.Equal({"Meeting Minutes have been saved.", "Meeting Minutes have been saved.", "Do you wish to save the changes you have made to the current Meeting record ?"}, messages)
        Assert.Equal({"M1"}, minutes)
        Assert.Equal(1, attendees.Rows.Count)
        Assert.Equal("Baker, Anna", attendees.Rows(0)("mtgAttendeeDisplayName"))
        Assert.Equal(mPersonId.ToString, attendees.Rows(0)("mtgAttendeeId").ToString)
        Assert.Equal("1", attendees.Rows(0)("mtgAttendeeAttended").ToString)
        ' Only the first person remains and attended, at rate 40 for 1.5 hours, so the cost is 40
        ' × 1.5 = 60.00. Had the removed attendee at rate 20 been kept, the cost would differ.
        Assert.EndsWith("60.00", cost)
    End Sub

    <Fact>
    Public Sub SaveFollowsTheSelectedTab()
        Dim states As New List(Of Boolean)
        Answerer.Run(Sub()
                         Using frm = Open()
                             frm.MinIT.TabControl.SelectedIndex = 1
                             states.Add(frm.btnSave.Enabled)
                             frm.MinIT.TabControl.SelectedIndex = 2
                             states.Add(frm.btnSave.Enabled)
                         End Using
                     End Sub)
        ' Save is disabled on tab 1 and enabled on tab 2.
        Assert.Equal({False, True}, states)
    End Sub

    <Fact>
    Public Sub ActionWithAnUpdateIsSaved()
        Dim intActionId As Integer
        Answerer.Run(Sub()
                         Using frm = Open()
                             AddMinute(frm)
                             intActionId = AddActionWithUpdate(frm, mPersonId)
                         End Using
                     End Sub)
        Dim action As DataRow = mDb.Query("SELECT * FROM mtgMeetingAction WHERE mtgActionId = @p0", intActionId).Rows(0)
        Assert.Equal("A/1", action("mtgActionCode"))
        Assert.Equal(mSequenceId, CInt(action("mtgMeetingSequenceId")))
        Assert.Equal(mPersonId, CInt(action("mtgActionOwner")))
        Dim updates As DataTable = mDb.Query("SELECT * FROM mtgMeetingActionUpdate WHERE mtgActionId = @p0", intActionId)
        Assert.Equal(1, updates.Rows.Count)
        Assert.Equal("Survey quote received", updates.Rows(0)("mtgActionUpdateDetails"))
    End Sub

    <Fact>
    Public Sub MinutesDocumentHoldsTheMinutesActions()
        Dim messages = Answerer.Run(Sub()
                                        Using frm = Open()
                                            AddMinute(frm)
                                            AddActionWithUpdate(frm, mPersonId)
                                            frm.MinIT.GenerateMinutesDocument.PerformClick()
                                        End Using
                                    End Sub)
        Assert.DoesNotContain("An error has occurred creating the set of minutes document.", messages)
        ' Single requires exactly one word-*.txt file in this instance's own output folder.
        Dim text As String = IO.File.ReadAllText(IO.Directory.GetFiles(mOfficeOut, "word-*.txt").Single())
        Assert.Contains("Harbour Board - M1", text)
        Assert.Contains("(10:00am to 11:30am)", text)
        Assert.Contains("A/1", text)
        Assert.Contains("Order the quay survey", text)
        Assert.Contains("Survey quote received", text)
    End Sub

    <Fact>
    Public Sub AssignedTaskRowExists()
        Dim intActionId As Integer
        Dim messages = Answerer.Run(Sub()
                                        Using frm = Open()
                                            AddMinute(frm)
                                            intActionId = AddActionWithUpdate(frm, mPersonId)
                                            frm.MinIT.AssignActionTask.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Contains("Meeting Action review details assigned.", messages)
        Dim task As DataRow = mDb.Query("SELECT * FROM tskTaskList WHERE tskChildTableItemId = @p0", intActionId).Rows(0)
        Assert.Equal(mPersonId, CInt(task("tskPersonId")))
        Assert.Equal(CInt(Velvidex.TaskType.MeetingAction), CInt(task("tskTaskType")))
        Assert.Equal("MTG", task("tskAssociatedType"))
        Assert.Equal(mSequenceId, CInt(task("tskAssociatedId")))
        ' The task is expected to be assigned by user 1.
        Assert.Equal(1, CInt(task("tskAssignedBy")))
        Dim mail As String = IO.File.ReadAllText(IO.Directory.GetFiles(mOfficeOut, "mail-*.txt").Single())
        Assert.Contains("anna.baker@example.org", mail)
        Assert.Contains("Action reference: A/1", mail)
    End Sub
End Class
