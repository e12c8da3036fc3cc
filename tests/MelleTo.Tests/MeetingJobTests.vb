Option Strict Off

''' <summary>
''' Meeting sequences, minutes, attendance, actions, documents and tasks, run through frmMain's own
''' buttons and handlers against the stand-in database, behind the licence check.
''' </summary>
Public Class MeetingJobTests
    Implements IClassFixture(Of MainDb)

    ''' <summary>
    ''' The fixture is made once for the whole class, so every test shares one database and the rows
    ''' earlier tests left behind. Each test therefore creates its own programme, sequence or person
    ''' and filters its queries and tree searches by those ids.
    ''' </summary>
    Private ReadOnly mDb As MainDb

    ''' <summary>
    ''' xUnit passes in the MainDb fixture that IClassFixture asks for. It is the same instance for
    ''' each test of this class.
    ''' </summary>
    Public Sub New(db As MainDb)
        mDb = db
    End Sub

    Private Function NewProgramme(name As String) As Integer
        Return CInt(mDb.Execute("INSERT INTO prgProgramme (prgProgrammeName, prgProgrammeCode, prgProgParentOrgID, prgProgSubProgramme, prgProgParentProgID, prgProgDisabled) VALUES (@p0, 'PG', 1, 0, 0, 0); SELECT @@IDENTITY", name))
    End Function

    ''' <summary>
    ''' Inserts a person and returns the new id. The rate goes into mntPersonInternalRate, which the
    ''' meeting cost test sums and multiplies by the meeting's length.
    ''' </summary>
    Private Function NewPerson(surname As String, rate As Decimal) As Integer
        Return CInt(mDb.Execute("INSERT INTO mntPersonnel (mntPersonSurname, mntPersonForenames, mntPersonReportInitials, mntPersonExternal, mntPersonManagement, mntPersonRetired, mntPersonInternalRate) VALUES (@p0, 'Ann', 'AN', 0, 0, 0, @p1); SELECT @@IDENTITY", surname, rate))
    End Function

    ''' <summary>
    ''' Search, then the programme and in the search dialog its first sequence or (by default) the
    ''' "create a new sequence" row.
    ''' </summary>
    Private Shared Sub AnswerSequenceSearch(a As Answerer, prg As Integer, Optional newSequence As Boolean = True)
        ' In the search dialog, picks the programme option and a row. With newSequence the last
        ' row is taken (the "create a new sequence" row, per the summary); otherwise the first row
        ' is taken. OK then closes the dialog.
        a.OnForm(Of frmWelleRioSelect)(Sub(f)
                                           f.rdoSelectProgramme.Checked = True
                                           f.lvwScheduleSelect.Items(If(newSequence, f.lvwScheduleSelect.Items.Count - 1, 0)).Selected = True
                                           f.btnOK.PerformClick()
                                       End Sub)
        ' Selects only the item whose Tag equals the programme id and clears every other item.
        ' Programmes from earlier tests in the shared database are therefore never picked
        ' alongside it.
        a.OnForm(Of frmProgSelect)(Sub(f)
                                       For Each itm As ListViewItem In f.lvwProgSelect.Items
                                           itm.Selected = (CStr(itm.Tag) = prg.ToString)
                                       Next
                                       f.btnOK.PerformClick()
                                   End Sub)
    End Sub

    <Fact>
    Public Sub NewSequenceForAProgrammeIsSavedUnderItInTheTree()
        ' A new programme has no sequences, so the sequence this test saves is the only one under
        ' it.
        Dim prg As Integer = NewProgramme("Harbour Programme")
        Dim parentTag As String = Nothing, nodeText As String = Nothing
        ' AnswerSequenceSearch registers the answers for the dialogs that btnSequenceSearch opens.
        ' The returned list holds the messages shown during the run, checked at the end.
        Dim messages = Answerer.Run(Sub(a) AnswerSequenceSearch(a, prg),
                                    Sub()
                                        ' StartMain sets up frmMain as its Load would. Using
                                        ' disposes the form before Answerer.Run returns.
                                        Using frm As frmMain = mDb.StartMain()
                                            frm.btnSequenceSearch.PerformClick()
                                            frm.txtSequenceTitle.Text = "Harbour Board"
                                            ' The frequency combo is set by its value code, and
                                            ' "M" is what the row must store.
                                            frm.cboSequenceFrequency.SelectedValue = "M"
                                            frm.btnSave.PerformClick()
                                            ' The form does not expose the new sequence id, so it
                                            ' is read back by programme id. There is exactly one
                                            ' row because the programme is new.
                                            Dim seq As DataTable = mDb.Query("SELECT mtgMeetingSequenceId FROM mtgMeetingSequence WHERE mtgMeetingLevelId = @p0", prg)
                                            ' Tree tags are a prefix plus an id: "MS" for a
                                            ' meeting sequence, and "PG" for a programme as the
                                            ' parent check below expects.
                                            Dim node As TreeNode = FindNode(frm.tvwMainLeft.Nodes, "MS" & seq.Rows(0)(0).ToString)
                                            parentTag = CStr(node.Parent.Tag)
                                            nodeText = node.Text
                                        End Using
                                    End Sub)
        ' A single save message means no validation message came before it.
        Assert.Equal({"Meeting details have been saved."}, messages)
        Dim row As DataRow = mDb.Query("SELECT mtgMeetingLevel, mtgMeetingTitle, mtgMeetingFrequency FROM mtgMeetingSequence WHERE mtgMeetingLevelId = @p0", prg).Rows(0)
        Assert.Equal({"PRG", "Harbour Board", "M"}, row.ItemArray.Select(Function(v) v.ToString()))
        Assert.Equal("PG" & prg, parentTag)
        Assert.Equal("Harbour Board", nodeText)
    End Sub

    <Fact>
    Public Sub InitiativeSequenceIsShownUnderItsInitiative()
        ' prjProjectInitiative = 1 makes the project an initiative. The sequence is inserted
        ' directly at level 'INI' with the project id as its level id.
        Dim ini As Integer = CInt(mDb.Execute("INSERT INTO prjProject (prjProjectName, prjProjectCode, prjProjectParentProgID, prjProjectParentOrgID, prjProjectParentProjectID, prjProjectSubProject, prjProjectInitiative, prjProjectDisabled) VALUES (@p0, 'IN', 0, 1, 0, 0, 1, 0); SELECT @@IDENTITY", "Green Berths"))
        Dim seq As Integer = CInt(mDb.Execute("INSERT INTO mtgMeetingSequence (mtgMeetingLevel, mtgMeetingLevelId, mtgMeetingTitle, mtgMeetingFrequency, mtgMeetingDay, mtgSequenceDisabled) VALUES ('INI', @p0, 'Berth Group', 'M', 0, 0); SELECT @@IDENTITY", ini))
        Dim parentTag As String = Nothing
        ' With no setup delegate, no dialog is answered; the test only reads the tree that
        ' StartMain builds.
        Answerer.Run(Sub()
                         Using frm As frmMain = mDb.StartMain()
                             parentTag = CStr(FindNode(frm.tvwMainLeft.Nodes, "MS" & seq).Parent.Tag)
                         End Using
                     End Sub)
        ' A sequence at level INI hangs under a node tagged "PI" plus the initiative id.
        Assert.Equal("PI" & ini, parentTag)
    End Sub

    <Fact>
    Public Sub SavingASequenceOpenedBySearchRenamesOnlyItsOwnNode()
        ' NewMinute returns {sequence id, minute id} and creates a programme named "Slip Board
        ' Programme" for the sequence.
        Dim ids As Integer() = mDb.NewMinute("Slip Board")
        ' The sequence's level id is the programme NewMinute made, which the search dialogs must
        ' select.
        Dim prg As Integer = CInt(mDb.Query("SELECT mtgMeetingLevelId FROM mtgMeetingSequence WHERE mtgMeetingSequenceId = @p0", ids(0)).Rows(0)(0))
        Dim texts As String = Nothing
        ' newSequence:=False takes the first row in the search dialog, so the existing sequence is
        ' opened instead of a new one being created.
        Dim messages = Answerer.Run(Sub(a) AnswerSequenceSearch(a, prg, newSequence:=False),
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            frm.btnSequenceSearch.PerformClick()
                                            frm.txtSequenceTitle.Text = "Slipway Board"
                                            frm.btnSave.PerformClick()
                                            ' The parent programme node and the sequence node are
                                            ' both read, so a save that renamed the wrong node
                                            ' shows up.
                                            texts = FindNode(frm.tvwMainLeft.Nodes, "PG" & prg).Text & "|" & FindNode(frm.tvwMainLeft.Nodes, "MS" & ids(0)).Text
                                        End Using
                                    End Sub)
        Assert.Equal({"Meeting details have been saved."}, messages)
        ' The programme keeps its own name and only the sequence node takes the new title.
        Assert.Equal("Slip Board Programme|Slipway Board", texts)
        Assert.Equal("Slipway Board", mDb.Query("SELECT mtgMeetingTitle FROM mtgMeetingSequence WHERE mtgMeetingSequenceId = @p0", ids(0)).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub SequenceWithoutTitleIsRefused()
        Dim prg As Integer = NewProgramme("Canal Programme")
        Dim messages = Answerer.Run(Sub(a) AnswerSequenceSearch(a, prg),
                                    Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            frm.btnSequenceSearch.PerformClick()
                                            ' Only the purpose is filled. The title stays empty,
                                            ' which Save must refuse.
                                            frm.txtSequencePurpose.Text = "Locks"
                                            frm.btnSave.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Equal({"Please enter a title for the meeting sequence."}, messages)
        ' No sequence row may exist for this programme after the refused save.
        Assert.Equal(0, mDb.Query("SELECT * FROM mtgMeetingSequence WHERE mtgMeetingLevelId = @p0 AND mtgMeetingLevel = 'PRG'", prg).Rows.Count)
    End Sub

    <Fact>
    Public Sub MinuteWithTwoAttendeesCostsTheirRatesForItsLength()
        Dim prg As Integer = NewProgramme("Quay Programme")
        ' The sequence is inserted directly, so the minute is created from the tree selection
        ' rather than through the search dialogs.
        Dim seq As Integer = CInt(mDb.Execute("INSERT INTO mtgMeetingSequence (mtgMeetingLevel, mtgMeetingLevelId, mtgMeetingTitle, mtgMeetingFrequency, mtgMeetingDay, mtgSequenceDisabled) VALUES ('PRG', @p0, 'Quay Board', 'M', 0, 0); SELECT @@IDENTITY", prg))
        ' Rates of 40 and 60 give 100 for each hour of meeting.
        Dim people As Integer() = {NewPerson("Moss", 40D), NewPerson("Reed", 60D)}
        Dim cost As String = Nothing
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            ' Selecting the sequence node gives btnMinutesNew the
                                            ' sequence that the new minute belongs to.
                                            frm.tvwMainLeft.SelectedNode = FindNode(frm.tvwMainLeft.Nodes, "MS" & seq)
                                            frm.btnMinutesNew.PerformClick()
                                            frm.txtMeetingCode.Text = "QB-1"
                                            ' The combo's values are ids as strings, so the person
                                            ' id is converted before it is set.
                                            frm.cboMeetingMinutesCreatedBy.SelectedValue = people(0).ToString
                                            frm.dtpMeetingDate.Value = #3/2/2026#
                                            frm.dtpMeetingExpectedStart.Value = #3/2/2026 9:00:00 AM#
                                            frm.dtpMeetingExpectedEnd.Value = #3/2/2026 10:30:00 AM#
                                            ' The first Save stores the minute and produces the
                                            ' first of the two save messages.
                                            frm.btnSave.PerformClick()
                                            ' Each person is chosen in the combo and added in
                                            ' turn, giving two attendee rows in the grid's table.
                                            For Each id As Integer In people
                                                frm.cboMinutesAttendees.SelectedValue = id.ToString
                                                frm.btnMinutesAttendeesAdd.PerformClick()
                                            Next
                                            ' Ticking "Attended" in the grid sets the bound column to its TrueValue.
                                            For Each r As DataRow In DirectCast(frm.dtgMeetingAttendees.DataSource, DataTable).Rows
                                                r("mtgAttendeeAttended") = 1
                                            Next
                                            ' A click on Save takes the focus from the grid's cell editor first.
                                            frm.btnSave.Focus()
                                            ' The second Save writes the attendees and their
                                            ' Attended flags, and updates the cost box.
                                            frm.btnSave.PerformClick()
                                            ' The cost is read after the second save, once both
                                            ' attendees are ticked.
                                            cost = frm.txtMeetingCost.Text
                                        End Using
                                    End Sub)
        Assert.Equal({"Meeting details have been saved.", "Meeting details have been saved."}, messages)
        Dim mtg As DataTable = mDb.Query("SELECT mtgMeetingId, mtgMeetingMinutesCreatedBy FROM mtgMeetingMinutes WHERE mtgMeetingSequenceId = @p0 AND mtgMeetingCode = 'QB-1'", seq)
        Assert.Equal(1, mtg.Rows.Count)
        ' The creator stored is the person id chosen in cboMeetingMinutesCreatedBy.
        Assert.Equal(people(0).ToString, mtg.Rows(0)(1).ToString)
        Dim attendees As DataTable = mDb.Query("SELECT mtgAttendeeId, mtgAttendeeAttended FROM mtgMeetingAttendee WHERE mtgMeetingId = @p0 ORDER BY mtgAttendeeId", mtg.Rows(0)(0))
        ' Each attendee appears as "id|1", in id order, which is the order NewPerson created them.
        Assert.Equal(people.Select(Function(p) p & "|1"), attendees.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString))
        ' Worked number: the meeting runs 9:00 to 10:30, which is 1.5 hours. (40 + 60) × 1.5 =
        ' 150, so the box must read "150.00" in the form's own number format.
        Assert.Equal(Format((40D + 60D) * 1.5D, "#,##0.00"), cost)
    End Sub

    <Fact>
    Public Sub FirstAttendeeAddedCanBeClickedInTheGrid()
        Dim ids As Integer() = mDb.NewMinute("Jetty Board")
        Dim person As Integer = NewPerson("Cole", 50D)
        Dim shown As String = Nothing
        Dim cell As DataGridCell
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            ' OpenMinute selects the sequence node and the
                                            ' minute's row, then runs the list's click handler so
                                            ' the minute loads.
                                            OpenMinute(frm, ids(0))
                                            frm.cboMinutesAttendees.SelectedValue = person.ToString
                                            frm.btnMinutesAttendeesAdd.PerformClick()
                                            ' A click focuses the grid, whose Enter starts editing its current cell.
                                            frm.dtgMeetingAttendees.Focus()
                                            ' Row 0, column 0 is the name column, so the first
                                            ' added attendee's surname must appear there.
                                            shown = CStr(frm.dtgMeetingAttendees(0, 0))
                                            ' What a click on the Attended cell does.
                                            frm.dtgMeetingAttendees.CurrentCell = New DataGridCell(0, 1)
                                            ' Reading CurrentCell back shows that the grid
                                            ' accepted the move to the Attended cell of that
                                            ' single row.
                                            cell = frm.dtgMeetingAttendees.CurrentCell
                                        End Using
                                    End Sub)
        ' No message may appear while adding or clicking.
        Assert.Empty(messages)
        Assert.Contains("Cole", shown)
        Assert.Equal(New DataGridCell(0, 1), cell)
    End Sub

    <Fact>
    Public Sub LastAttendeeRemovedThenAnotherTickedIsSaved()
        Dim ids As Integer() = mDb.NewMinute("Mole Board")
        ' Stored in this order; the grid lists them by name, so its last row is the first stored.
        Dim people As Integer() = {NewPerson("Okafor", 40D), NewPerson("Lindqvist", 30D), NewPerson("Mensah", 50D)}
        ' All three start with Attended 0 and Copy 0. The later save must change only the apology
        ' flag of one of them.
        For Each id As Integer In people
            mDb.NewAttendee(ids(1), id, 0, 0)
        Next
        Dim cell As DataGridCell
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            ' Row 2 of the name-sorted grid is Okafor, the first
                                            ' person stored.
                                            frm.dtgMeetingAttendees.CurrentCell = New DataGridCell(2, 0)
                                            frm.btnMinutesAttendeesRemove.PerformClick()
                                            ' After the removal two rows remain, and the current
                                            ' cell moves to column 1 of row 0.
                                            frm.dtgMeetingAttendees.CurrentCell = New DataGridCell(0, 1)
                                            cell = frm.dtgMeetingAttendees.CurrentCell
                                            ' Rows(1) of the bound table is Mensah, people(2), as
                                            ' the stored result below expects; the apology is
                                            ' ticked on that person.
                                            DirectCast(frm.dtgMeetingAttendees.DataSource, DataTable).Rows(1)("mtgAttendeeApologyReceived") = 1
                                            ' Focus is moved to Save first, as a real click would
                                            ' take it from the grid's editor.
                                            frm.btnSave.Focus()
                                            frm.btnSave.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Equal({"Meeting details have been saved."}, messages)
        Assert.Equal(New DataGridCell(0, 1), cell)
        Dim attendees As DataTable = mDb.Query("SELECT mtgAttendeeId, mtgAttendeeApologyReceived FROM mtgMeetingAttendee WHERE mtgMeetingId = @p0 ORDER BY mtgAttendeeId", ids(1))
        ' Okafor's row is gone. Lindqvist keeps apology 0 and Mensah is stored with 1.
        Assert.Equal({people(1) & "|0", people(2) & "|1"}, attendees.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString))
    End Sub

    <Fact>
    Public Sub AttendeeRemovedFromTheGridSortedByAHeaderIsTheOneSelected()
        Dim ids As Integer() = mDb.NewMinute("Sluice Board")
        Dim people As Integer() = {NewPerson("Abbott", 40D), NewPerson("Byrne", 30D)}
        ' Abbott is stored first and sorts first by name ascending.
        For Each id As Integer In people
            mDb.NewAttendee(ids(1), id, 0, 0)
        Next
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            Dim attendees As DataTable = frm.dtgMeetingAttendees.DataSource
                                            ' What a click on the name column's header does twice: Byrne now shows first.
                                            attendees.DefaultView.Sort = attendees.Columns(0).ColumnName & " DESC"
                                            ' After the descending sort, view row 0 is Byrne, even
                                            ' though the table's first row is Abbott.
                                            frm.dtgMeetingAttendees.CurrentCell = New DataGridCell(0, 0)
                                            ' Remove must act on the row the grid shows as
                                            ' selected (Byrne), not on the table row at the same
                                            ' index.
                                            frm.btnMinutesAttendeesRemove.PerformClick()
                                            frm.btnSave.Focus()
                                            frm.btnSave.PerformClick()
                                        End Using
                                    End Sub)
        Assert.Equal({"Meeting details have been saved."}, messages)
        ' Only Abbott, people(0), remains, which shows the removal followed the sorted view.
        Assert.Equal({people(0)}, mDb.Query("SELECT mtgAttendeeId FROM mtgMeetingAttendee WHERE mtgMeetingId = @p0", ids(1)).Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
    End Sub

    <Fact>
    Public Sub AttendeeAlreadyListedIsRefused()
        Dim ids As Integer() = mDb.NewMinute("Dock Board")
        Dim person As Integer = NewPerson("Hale", 50D)
        ' The person is already stored as an attendee of the minute before the form opens.
        mDb.NewAttendee(ids(1), person, 1, 0)
        Dim rows As Integer
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            frm.cboMinutesAttendees.SelectedValue = person.ToString
                                            ' Adding the same person a second time must be refused
                                            ' with a message.
                                            frm.btnMinutesAttendeesAdd.PerformClick()
                                            rows = DirectCast(frm.dtgMeetingAttendees.DataSource, DataTable).Rows.Count
                                        End Using
                                    End Sub)
        Assert.Equal({"Selected attendee has already been included in the attendees list."}, messages)
        ' The bound table still holds only the one stored attendee.
        Assert.Equal(1, rows)
    End Sub

    <Fact>
    Public Sub EndBeforeStartIsMovedToTheStart()
        Dim ids As Integer() = mDb.NewMinute("Pier Board")
        Dim start As Date, finish As Date
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            frm.dtpMeetingExpectedStart.Value = #3/2/2026 10:30:00 AM#
                                            ' The end is set half an hour before the start.
                                            frm.dtpMeetingExpectedEnd.Value = #3/2/2026 10:00:00 AM#
                                            ' Validating only fires when focus leaves the picker,
                                            ' so the form's handler is called directly with the
                                            ' end picker as sender.
                                            Handler(frm, "MeetingTimesValidating", frm.dtpMeetingExpectedEnd, New ComponentModel.CancelEventArgs)
                                            start = frm.dtpMeetingExpectedStart.Value
                                            finish = frm.dtpMeetingExpectedEnd.Value
                                        End Using
                                    End Sub)
        Assert.Equal({"Start time must not be after end time for meeting."}, messages)
        ' After the warning, the end equals the start: the end is moved back to the start time.
        Assert.Equal(start, finish)
    End Sub

    <Fact>
    Public Sub ActionWithOneUpdateIsSavedAndListed()
        Dim ids As Integer() = mDb.NewMinute("Lock Board")
        Dim listed As String = Nothing, updates As Integer
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            ' The action buttons act on the Actions tab, which is
                                            ' selected first.
                                            frm.tabMinutesActions.SelectedTab = frm.tbpActions
                                            frm.btnActionNew.PerformClick()
                                            frm.txtActionCode.Text = "A1"
                                            frm.txtActionDetails.Text = "Survey the lock gates"
                                            ' The owner is personnel id 1, and the stored row must
                                            ' show it.
                                            frm.cboActionOwner.SelectedValue = "1"
                                            frm.cboActionPriority.SelectedValue = "H"
                                            ' The first Update stores the action before any update
                                            ' row exists.
                                            frm.btnActionUpdate.PerformClick()
                                            ' An update typed into the grid's new row.
                                            Dim grid As DataTable = frm.dtgActionUpdates.DataSource
                                            ' A row added to the update grid's table stands for an
                                            ' update typed into the grid's new row.
                                            Dim r As DataRow = grid.NewRow()
                                            r("mtgActionUpdateDate") = #3/9/2026#
                                            r("mtgActionUpdateDetails") = "Diver booked"
                                            grid.Rows.Add(r)
                                            ' The second Update saves the new update row against
                                            ' the stored action.
                                            frm.btnActionUpdate.PerformClick()
                                            ' Each list item is read as "code:details" from its
                                            ' text and first subitem.
                                            listed = String.Join("|", frm.lvwActionsList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ":" & i.SubItems(1).Text))
                                            updates = DirectCast(frm.dtgActionUpdates.DataSource, DataTable).Rows.Count
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        Dim action As DataTable = mDb.Query("SELECT mtgActionId, mtgMeetingId, mtgActionOwner, mtgActionStatus, mtgActionPriority FROM mtgMeetingAction WHERE mtgMeetingSequenceId = @p0 AND mtgActionCode = 'A1'", ids(0))
        ' Skip(1) drops the action id. Meeting id, owner and priority are what the form set, and
        ' status "O" is what a new action gets without the test setting it.
        Assert.Equal({ids(1).ToString, "1", "O", "H"}, action.Rows(0).ItemArray.Skip(1).Select(Function(v) v.ToString()))
        Assert.Equal({"Diver booked"}, mDb.Query("SELECT mtgActionUpdateDetails FROM mtgMeetingActionUpdate WHERE mtgActionId = @p0", action.Rows(0)(0)).Rows.Cast(Of DataRow).Select(Function(x) x(0).ToString))
        Assert.Equal("A1:Survey the lock gates", listed)
        ' After the save the update grid holds exactly the one update.
        Assert.Equal(1, updates)
    End Sub

    <Fact>
    Public Sub DocumentIsLinkedAndListed()
        Dim ids As Integer() = mDb.NewMinute("Weir Board")
        ' A fresh folder with eight hex characters from a new Guid keeps runs from meeting each
        ' other's files.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "mellento-doc-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(folder)
        Dim file As String = IO.Path.Combine(folder, "Weir survey.doc")
        IO.File.WriteAllText(file, "survey")
        Dim listed As String = Nothing
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            OpenMinute(frm, ids(0))
                                            frm.tabMinutesActions.SelectedTab = frm.tbpDocuments
                                            ' PerformClick blocks while the file dialog is open.
                                            ' The timer, started beforehand, finds the dialog,
                                            ' types the path and clicks its open button.
                                            AnswerFileDialog(file)
                                            frm.btnDocumentsNew.PerformClick()
                                            frm.txtDocumentDesc.Text = "Survey report"
                                            frm.txtDocumentVersion.Text = "2"
                                            ' Update saves the document row with the description
                                            ' and version typed after the file was chosen.
                                            frm.btnDocumentsUpdate.PerformClick()
                                            ' Columns 0, 6 and 7 of the list hold the file name,
                                            ' description and folder.
                                            listed = String.Join("|", frm.lvwDocuments.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ":" & i.SubItems(6).Text & ":" & i.SubItems(7).Text))
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        Dim doc As DataRow = mDb.Query("SELECT mtgMeetingId, mtgDocumentName, mtgDocumentPath, mtgDocumentDesc, mtgDocumentVersion FROM mtgMeetingDocument WHERE mtgMeetingSequenceId = @p0", ids(0)).Rows(0)
        ' The folder is stored with a trailing separator, separate from the file name.
        Dim path As String = folder & IO.Path.DirectorySeparatorChar
        Assert.Equal({ids(1).ToString, "Weir survey.doc", path, "Survey report", "2"}, doc.ItemArray.Select(Function(v) v.ToString()))
        Assert.Equal("Weir survey.doc:Survey report:" & path, listed)
    End Sub

    <Fact>
    Public Sub ClosedTaskStaysClosedAndIsHiddenUnlessIncluded()
        ' A task for person 1 is inserted with tskTaskCompleted = 0, so it starts open and is
        ' listed.
        Dim task As Integer = CInt(mDb.Execute("INSERT INTO tskTaskList (tskPersonId, tskAssociatedType, tskAssociatedId, tskTableType, tskTableItemId, tskChildTableItemId, tskAssignedDate, tskTargetDate, tskAssignedBy, tskTaskCompleted, tskTaskPriority, tskTaskDetails, tskTaskType) VALUES (1, 'MTG', 0, 'A', 0, 0, @p0, @p1, 1, 0, 'H', @p2, 1); SELECT @@IDENTITY",
                                               #3/2/2026#, #3/20/2026#, "Ref: T1 (Harbour): Check the moorings"))
        Dim afterClose As String = Nothing, afterReload As String = Nothing, withClosed As String = Nothing
        ' Joins column 4 of every listed item tagged with this task's id. The result is empty when
        ' the task is not listed.
        Dim status As Func(Of frmMain, String) = Function(f) String.Join("|", f.lvwTasks.Items.Cast(Of ListViewItem).Where(Function(i) CStr(i.Tag) = task.ToString).Select(Function(i) i.SubItems(4).Text))
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            ' The menu item fills lvwTasks with the person's open
                                            ' tasks.
                                            frm.mnuMainTasksPersonnel.PerformClick()
                                            Dim item As ListViewItem = frm.lvwTasks.Items.Cast(Of ListViewItem).First(Function(i) CStr(i.Tag) = task.ToString)
                                            item.Selected = True
                                            ' The click handler loads the selected task so that
                                            ' btnStatus acts on it.
                                            Handler(frm, "lvwTasksClick", frm.lvwTasks, EventArgs.Empty)
                                            ' Changing the status closes the task, after which the
                                            ' list no longer shows it.
                                            frm.btnStatus.PerformClick()
                                            afterClose = status(frm)
                                            ' Reopening the list from the menu must still leave
                                            ' the closed task out.
                                            frm.mnuMainTasksPersonnel.PerformClick()
                                            afterReload = status(frm)
                                            ' Status is read right after the box is ticked, so
                                            ' ticking it alone must relist the tasks with closed
                                            ' ones included.
                                            frm.chkIncludeClosedTasks.Checked = True
                                            withClosed = status(frm)
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        Assert.Equal("", afterClose)
        Assert.Equal("", afterReload)
        Assert.Equal("Closed", withClosed)
        ' The stored task is marked completed (1), not only hidden on screen.
        Assert.Equal("1", mDb.Query("SELECT tskTaskCompleted FROM tskTaskList WHERE tskTaskId = @p0", task).Rows(0)(0).ToString)
    End Sub
End Class
