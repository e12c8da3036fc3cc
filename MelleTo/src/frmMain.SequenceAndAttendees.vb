' Handles the meeting sequence and attendance parts of the main form. Attendees come from a
' matching Outlook calendar entry or are added and removed by hand in a grid bound to a DataTable,
' and the attendance cost is worked out from that table. Saving writes the sequence through
' MeetingSequence and, when minutes changed, the current minute, then rebuilds the form and
' reselects a minute. The search handlers run only after CheckDetailSave allows it, then reload
' the sequence and locate the tree node for the chosen hierarchy level. The mbMinutesModified,
' mbSequenceModified and mbActionsModified flags are shared across these methods to track unsaved
' edits.
Imports CalreTia
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports System.Windows.Forms
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' --------------------------------------------------------
    ''' <summary>
    ''' Check Outlook for attendance records of this meeting
    ''' </summary>
    ''' <returns>Boolean success</returns>
    ''' --------------------------------------------------------
    Public Function CheckOutlook() As Boolean
        'Check Outlook for attendance records of this meeting

        On Error GoTo ErrorHandler
        ' Holds the grid's bound attendee table. It is cleared and refilled for each matching
        ' appointment, so when several appointments match, only the rows from the last one remain.
        Dim dtAttendees As DataTable
        Dim bMatchFound As Boolean
        Dim drNewAttendee As DataRow
        Dim bResult As Boolean
        Dim strResult As String
        '
        'Initialize
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        bMatchFound = False

        ' A new Outlook.Application is created and its MAPI namespace opened. Any failure here or
        ' later in the scan jumps to ErrorHandler, which reports access denied and returns False.
        Dim outlookApp As New Outlook.Application
        Dim nsp As Outlook.NameSpace = outlookApp.GetNamespace("MAPI")
        'access the default calendar folder.
        Dim calendarFolder As Outlook.MAPIFolder = nsp.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderCalendar)
        Dim meetingItems As Outlook.Items = calendarFolder.Items
        Dim appointment As Outlook.AppointmentItem
        Dim recipient As Outlook.Recipient
        '
        Dim requiredAttendees, optionalAttendees As String
        Dim strName As String
        '
        Dim dtMeeting As Date
        Dim dtMeetingStart As Date
        Dim strRecipientAddress As String
        Dim strNoMail As String = ""
        '
        meetingItems.IncludeRecurrences = True
        '
        'Initialize meeting timeframe - allowing for modifications
        dtMeeting = dtpMeetingDate.Value
        ' The actual start is used when its picker is checked, otherwise the expected start; the
        ' date part always comes from the meeting date picker.
        dtMeetingStart = IIf(dtpMeetingActualStart.Checked, dtpMeetingActualStart.Value, dtpMeetingExpectedStart.Value)

        ' Because IncludeRecurrences is set, recurring meetings are enumerated as individual
        ' occurrences, so a single occurrence on the meeting date can match.
        For Each appointment In meetingItems

            ' A match needs the same calendar date and the appointment's time-of-day text equal to
            ' FormatDate's string for the chosen start, so an appointment on the right day at
            ' another time is skipped.
            If appointment.Start.Date = dtMeeting.Date And appointment.Start.TimeOfDay.ToString = FormatDate(dtMeetingStart, 8) Then

                bMatchFound = True
                ' The grid is unbound while rows change. It is rebound after the loop, and only
                ' when a match was found.
                If Not dtgMeetingAttendees.DataSource Is Nothing Then dtAttendees = dtgMeetingAttendees.DataSource
                dtgMeetingAttendees.DataSource = Nothing
                dtAttendees.Rows.Clear()
                '
                'Get attendees
                requiredAttendees = appointment.RequiredAttendees
                ' optionalAttendees is reused below to hold each matched person's display text.
                optionalAttendees = appointment.OptionalAttendees
                '
                'Create new attendee record for each attendee
                For Each recipient In appointment.Recipients
                    '
                    strRecipientAddress = recipient.Address
                    ' The recipient address is resolved to a personnel id string, where zero means
                    ' no match. CDbl needs the string to be numeric, or control moves to
                    ' ErrorHandler. Unmatched addresses are collected in strNoMail.
                    strName = GetPersonFromMailAddress(strRecipientAddress)
                    '
                    If Not CDbl(strName) = 0 Then
                        'Valid email address
                        optionalAttendees = GetReferenceText(strName, "mntPersonnel", False, 0)
                        '
                        drNewAttendee = dtAttendees.NewRow

                        ' Fields are set by column name. New attendees start with all four status
                        ' flags at 0 and take the meeting id from the meeting code box's Tag,
                        ' where Val gives 0 for a non-numeric tag.
                        drNewAttendee("mtgAttendeeDisplayName") = optionalAttendees
                        drNewAttendee("mtgAttendeeAttended") = 0
                        drNewAttendee("mtgAttendeeApologyReceived") = 0
                        drNewAttendee("mtgAttendeeAbsent") = 0
                        drNewAttendee("mtgAttendeeCopy") = 0
                        drNewAttendee("mtgMeetingID") = Val(txtMeetingCode.Tag)
                        drNewAttendee("mtgAttendeeID") = strName
                        '
                        dtAttendees.Rows.Add(drNewAttendee)

                    Else
                        'Record unmatched email addresses
                        strNoMail = strNoMail & strRecipientAddress & ", "
                        '
                    End If

                Next

            End If
        Next
        '
        outlookApp = Nothing
        ' References to the Outlook objects are dropped after the scan, whether or not a match was
        ' found.
        nsp = Nothing
        meetingItems = Nothing
        calendarFolder = Nothing
        '
        Cursor.Current = System.Windows.Forms.Cursors.Default
        '
        If bMatchFound Then
            'Display findings
            mbMinutesModified = True
            '
            dtgMeetingAttendees.DataSource = dtAttendees
            '
            strResult = "Meeting attendance records have been updated with MS Outlook details."
            '
            If Not strNoMail = "" Then
                ' The unmatched list is appended exactly as it was built, so it ends with a comma
                ' and a space.
                strResult = strResult & vbNewLine & "Following attendees could not be matched with welleRio personnel - " & vbNewLine & strNoMail
            End If
            ' mbMinutesModified is already set on this path, so btnSaveClick treats the minutes as
            ' changed and requires a meeting code.
            MsgBox(strResult, MsgBoxStyle.Information, "WelleRio")
        Else
            'No match found
            MsgBox("Could not retrieve Outlook details for this meeting.", MsgBoxStyle.Exclamation, "WelleRio")
        End If
        '
        Return True
        '
ErrorHandler:
        '
        bResult = False
        ' The cursor is restored on the error path too, and the function returns False.
        Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox("An error has occurred retrieving Outlook meeting details. Access denied by MS Outlook.", MsgBoxStyle.Critical, "WelleRio")
        '
        Return bResult

    End Function

    ''' <summary>
    ''' Adds the attendee chosen in cboMinutesAttendees as a new row. A SelectedValue of 0 means
    ''' nothing is chosen, and an id already present in column 6 is rejected, so each person appears
    ''' once. Any error exits silently.
    ''' </summary>
    Private Sub btnMinutesAttendeesAddClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMinutesAttendeesAdd.Click
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Add an attendee to the current meeting
        ''' </summary>
        ''' --------------------------------------------------------
        '
        Dim objDataTable As DataTable
        Dim objDataCell As DataGridCell
        Dim objDataRow As DataRow
        Dim intRow As Integer
        '
        On Error GoTo ErrorHandler
        '
        If cboMinutesAttendees.SelectedValue = 0 Then MsgBox("Please select an attendee from the list above.", MsgBoxStyle.Exclamation, "WelleRio") : cboMinutesAttendees.Focus() : Exit Sub
        '
        'Check if attendee already exists in list
        objDataTable = dtgMeetingAttendees.DataSource
        '
        For Each objDataRow In objDataTable.Rows
            ' Ids are compared as text: the stored column 6 value is converted with ToString and
            ' compared to the selected value.
            If objDataRow(6).ToString = cboMinutesAttendees.SelectedValue Then
                MsgBox("Selected attendee has already been included in the attendees list.", MsgBoxStyle.Exclamation, "WelleRio") : cboMinutesAttendees.Focus() : Exit Sub
            End If
        Next
        objDataRow = Nothing
        ' Columns are written by position, so this depends on the table's column order. The values
        ' mirror what CheckOutlook sets by name: display text, four flags at 0, meeting id and
        ' attendee id.
        objDataRow = objDataTable.NewRow
        '
        objDataRow(0) = cboMinutesAttendees.Text
        objDataRow(1) = 0
        objDataRow(2) = 0
        objDataRow(3) = 0
        objDataRow(4) = 0
        objDataRow(5) = mintCurrentMeetingId
        objDataRow(6) = cboMinutesAttendees.SelectedValue
        ' The grid is detached while the row is added and reattached afterwards, so it rebinds to
        ' the updated table.
        dtgMeetingAttendees.DataSource = Nothing
        objDataTable.Rows.Add(objDataRow)
        ' intRow is the new row's table index, e.g. 4 once the table holds 5 rows. The current
        ' cell is moved there so the new attendee is highlighted.
        intRow = objDataTable.Rows.Count - 1
        dtgMeetingAttendees.DataSource = objDataTable
        '
        objDataCell = dtgMeetingAttendees.CurrentCell
        objDataCell.RowNumber = intRow
        dtgMeetingAttendees.CurrentCell = objDataCell
        '
        mbMinutesModified = True
        '
        Exit Sub
        '
ErrorHandler:
        '
        Exit Sub
        '
    End Sub

    ''' <summary>
    ''' Removes the attendee row under the grid's current cell, then recalculates the cost and marks
    ''' the minutes as changed. Any error shows a message instead.
    ''' </summary>
    Private Sub btnMinutesAttendeesRemoveClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMinutesAttendeesRemove.Click
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Remove selected attendance record from the meeting
        ''' </summary>
        ''' --------------------------------------------------------
        '
        Dim dtAttendees As DataTable
        Dim dgCurrentDataCell As DataGridCell
        Dim intRow As Integer
        Dim objDataRow As DataRow
        Dim strAttendee As String
        '
        On Error GoTo ErrorHandler
        '
        dtgMeetingAttendees.Focus()
        ' The grid's current row index is used as a position in the table's default view, which
        ' follows the grid's sort order.
        intRow = dtgMeetingAttendees.CurrentRowIndex
        '
        dgCurrentDataCell = dtgMeetingAttendees.CurrentCell
        '
        dgCurrentDataCell.ColumnNumber = 6
        '
        strAttendee = dgCurrentDataCell.ToString
        ' When the grid has no bound table, nothing is removed, but the cost is still recalculated
        ' and mbMinutesModified still set.
        dtAttendees = dtgMeetingAttendees.DataSource
        '
        If Not dtAttendees Is Nothing Then
            'Delete selected attendee from list
            objDataRow = dtAttendees.DefaultView(intRow).Row
            ' Detaching the grid before Rows.Remove and reattaching it afterwards makes the grid
            ' show the updated table, which CalculateMeetingCost then sums.
            dtgMeetingAttendees.DataSource = Nothing
            dtAttendees.Rows.Remove(objDataRow)
            dtgMeetingAttendees.DataSource = dtAttendees
        End If
        '
        CalculateMeetingCost()
        mbMinutesModified = True
        '
        Exit Sub
        '
ErrorHandler:
        '
        MsgBox("Error occurred removing selected Attendee record.", MsgBoxStyle.Exclamation, "WelleRio")
        Exit Sub
        '
    End Sub

    ''' <summary>
    ''' Sums GetPersonnelCost over the rows whose column 1 reads "1" and multiplies the total by the
    ''' meeting length in hours. The result is written to txtMeetingCost with mstrCurrencySymbol.
    ''' With no bound table it returns without changing the text box.
    ''' </summary>
    Private Sub CalculateMeetingCost()
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Calculate and display the cost of the selected meeting
        ''' </summary>
        ''' --------------------------------------------------------
        '
        Dim decTotalCost, decPersonnelCost, decMeetingDuration As Decimal
        Dim objDataTable As DataTable
        Dim objDataRow As DataRow
        Dim dtpMeetingStart, dtpMeetingEnd As Date
        '
        'Calculate Total Cost of attendees at meeting
        decTotalCost = 0
        ' The duration stays at 1 hour only when either parsed time equals Date.MinValue.
        decMeetingDuration = 1
        '
        objDataTable = dtgMeetingAttendees.DataSource
        If objDataTable Is Nothing Then Exit Sub
        '
        For Each objDataRow In objDataTable.Rows
            'Want total cost for each attendee who attended meeting
            If objDataRow(1).ToString = "1" Then
                ' Column 6 is passed to GetPersonnelCost as text. Rows not marked attended add
                ' nothing.
                decPersonnelCost = GetPersonnelCost(objDataRow(6).ToString)
                decTotalCost = decTotalCost + decPersonnelCost
            End If
        Next objDataRow
        '
        'Calculate duration of meeting
        If dtpMeetingActualStart.Checked And dtpMeetingActualEnd.Checked Then
            ' Actual times are used only when both actual pickers are checked; otherwise both
            ' expected times are used, so actual and expected values are never mixed. Each time is
            ' built from the date picker's text plus the time picker's text, then parsed with
            ' CDate.
            dtpMeetingStart = CDate(dtpMeetingDate.Text & " " & dtpMeetingActualStart.Text)
            dtpMeetingEnd = CDate(dtpMeetingDate.Text & " " & dtpMeetingActualEnd.Text)
        Else
            dtpMeetingStart = CDate(dtpMeetingDate.Text & " " & dtpMeetingExpectedStart.Text)
            dtpMeetingEnd = CDate(dtpMeetingDate.Text & " " & dtpMeetingExpectedEnd.Text)
        End If
        '
        If Not dtpMeetingStart = Date.MinValue And Not dtpMeetingEnd = Date.MinValue Then
            ' DateDiff counts whole minutes, which are divided by 60. E.g. 09:00 to 10:30 gives 90
            ' / 60 = 1.5 hours, so attended costs of 50 and 30 display as 80 × 1.5 = 120.00. An
            ' end earlier than the start gives a negative duration.
            decMeetingDuration = DateDiff(DateInterval.Minute, dtpMeetingStart, dtpMeetingEnd) / 60
        End If
        '
        txtMeetingCost.Text = mstrCurrencySymbol & Format(decTotalCost * decMeetingDuration, "#,##0.00")

    End Sub

    ''' <summary>
    ''' Checks the title and, when minutes changed, the meeting code. It then saves the sequence and
    ''' possibly the current minute, rebuilds the form, reselects a minute and updates the
    ''' sequence's tree node text with the title.
    ''' </summary>
    Private Sub btnSaveClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Save the sequence record and current minute details
        ''' </summary>
        ''' --------------------------------------------------------
        '
        Dim bOK As Boolean, intMaxMinuteId As Integer, bNodeFound As Boolean
        ' The meeting code's Tag is captured before saving. Val turns the "NEW" tag into 0, which
        ' later selects the newest minute instead of a specific one.
        Dim intCurrentMinuteId As Integer
        Dim objListItem As ListViewItem
        '
        'Check for minimum mandatory fields
        If txtSequenceTitle.Text = "" Then
            MsgBox("Please enter a title for the meeting sequence.", MsgBoxStyle.Exclamation, "WelleRio")
            txtSequenceTitle.Focus()
            Exit Sub
        End If
        '
        If mbMinutesModified = True Then
            If txtMeetingCode.Text = "" Then
                MsgBox("Please enter a reference code for the minutes.", MsgBoxStyle.Information, "WelleRio")
                txtMeetingCode.Focus()
                Exit Sub
            End If
        End If
        '
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        '
        'Cache last active item
        intCurrentMinuteId = Val(txtMeetingCode.Tag)
        '
        'Save changes if made
        bOK = SaveSequence(True)
        '
        If mbMinutesModified = True Then
            ' The minute is saved only when it is new (Tag "NEW") or a minute is selected. bOK is
            ' then replaced by UpdateCurrentMinute's result, so the confirmation follows the
            ' minute save when that runs.
            If txtMeetingCode.Tag = "NEW" Or lvwMinutesList.SelectedItems.Count > 0 Then bOK = UpdateCurrentMinute()
        End If
        '
        If bOK = True Then
            MsgBox("Meeting details have been saved.", MsgBoxStyle.Information, "WelleRio")
        End If
        '
        'Clear and reload control
        ClearControl()
        ' Clearing and repopulating rebuilds the minutes list and loses the earlier selection,
        ' which is restored below by matching item Tags.
        PopulateMeetingSequence()
        '
        'Reload details
        If intCurrentMinuteId = 0 Then
            'Select last item added
            For Each objListItem In lvwMinutesList.Items
                ' The newest minute is taken to be the item with the highest Tag, e.g. tags 4, 7
                ' and 12 select 12. intMaxMinuteId starts at 0, so an empty list selects nothing.
                If Val(objListItem.Tag) > intMaxMinuteId Then intMaxMinuteId = Val(objListItem.Tag)
            Next
            '
            For Each objListItem In lvwMinutesList.Items
                If Val(objListItem.Tag) = intMaxMinuteId Then objListItem.Selected = True : Call objListItem.EnsureVisible : Call lvwMinutesListClick(lvwMinutesList, New EventArgs) : lvwMinutesList.Focus() : Exit For
            Next
        Else
            'Reselect last record
            For Each objListItem In lvwMinutesList.Items
                ' lvwMinutesListClick is called directly after selecting, so the details are
                ' reloaded for that item as a click would.
                If Val(objListItem.Tag) = intCurrentMinuteId Then objListItem.Selected = True : Call objListItem.EnsureVisible : Call lvwMinutesListClick(lvwMinutesList, New EventArgs) : lvwMinutesList.Focus() : Exit For
            Next
        End If
        '
        'Enable the delete button as there will be at least one Minute from now on
        If btnMinutesRemove.Enabled = False Then btnMinutesRemove.Enabled = True
        '
        FindTreeNode(tvwMainLeft, tnRootNode, "MS" & mintCurrentSequenceId.ToString, bNodeFound)
        ' The key "MS" plus the sequence id matches the key SaveSequence gives new sequence nodes.
        ' When a node is found, the selected node's text is set to the saved title.
        If bNodeFound Then tvwMainLeft.SelectedNode.Text = txtSequenceTitle.Text
        '
        Cursor.Current = System.Windows.Forms.Cursors.Default
        '
    End Sub

    ''' <summary>
    ''' Copies the form's sequence fields into MeetingSequence and calls Update when
    ''' mbSequenceModified is set, then adds a tree node when the sequence is new. It returns False
    ''' without saving when there is no current id and the Tag is not "NEW", when the id box
    ''' disagrees with mintCurrentSequenceId, or when Update fails. On an exception ExceptionHandler
    ''' runs and the result stays False.
    ''' </summary>
    Private Function SaveSequence(ByVal bDisplayOK As Boolean) As Boolean
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Save the Meeting Sequence details
        ''' </summary>
        ''' --------------------------------------------------------
        '
        Dim bOK As Boolean
        Dim strNodeText As String
        Dim strNodeKey As String
        Dim intLevelID As Integer
        Dim strLevel As String

        On Error GoTo ErrorHandler
        '
        'Check for updated details
        If (mintCurrentSequenceId = 0) And (txtSequenceId.Tag <> "NEW") Then
            SaveSequence = False
            Exit Function
        End If
        '
        'Update meeting details if necessary
        If mintCurrentSequenceId <> Val(txtSequenceId.Text) Then
            '
            MsgBox("An error has occurred in updating this item - identity mismatch.", MsgBoxStyle.Exclamation, "WelleRio")
            SaveSequence = False
            Exit Function
        End If
        '
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        '
        If mbSequenceModified = True Then
            'UPDATE SEQUENCE
            With MeetingSequence
                '
                'Sequence items
                .MeetingTitle = txtSequenceTitle.Text
                .MeetingPurpose = txtSequencePurpose.Text
                .MeetingDefaultVenue = txtSequenceDefaultLocation.Text
                .MeetingFrequency = cboSequenceFrequency.SelectedValue
                '
                Select Case cboSequenceFrequency.SelectedValue
                    ' Frequency decides which date fields are kept. "D" clears both, "W" and "F"
                    ' keep the weekday, and any other code keeps the free-text date description
                    ' with day 0.
                    Case "D"    'Daily
                        .MeetingDay = 0
                        .MeetingDateDesc = ""
                    Case "W", "F"   'Weekly / Fortnightly
                        .MeetingDay = cboSequenceWeekDay.SelectedValue
                        .MeetingDateDesc = ""
                    Case Else
                        .MeetingDay = 0
                        .MeetingDateDesc = txtSequenceDateText.Text
                End Select
                '
                '
                .MeetingInitialDate = CDate(dtpSequenceInitialDate.Text)
                '
                'Set audit details
                .MeetingSequenceModifiedBy = CInt(VelvidexUser.UserID)
                ' Both audit flags are reset on every save. Added is then set only for a sequence
                ' with no id yet, and Update receives that flag.
                .MeetingSequenceAdded = False
                .MeetingSequenceModified = True
                '
                If (mintCurrentSequenceId = 0) Then
                    .MeetingSequenceAdded = True
                End If
                '
                If .Update(mintCurrentSequenceId, .MeetingSequenceAdded) = False Then
                    'Error updating details
                    MsgBox("Could not update meeting details.", MsgBoxStyle.Critical, "WelleRio")
                    SaveSequence = False
                    Exit Function
                Else
                    'Cache new SequenceId
                    If .MeetingSequenceAdded Then mintCurrentSequenceId = .MeetingSequenceId
                    ' A newly added sequence takes the id assigned by Update, which the node key
                    ' below depends on. mbRefresh is set after any successful update.
                    mbRefresh = True
                End If
            End With
            '
        End If
        '
        If txtSequenceId.Tag = "NEW" Then
            'Add treenode
            strLevel = MeetingSequence.MeetingLevel.ToString
            ' This maps level codes to tree key prefixes, and unknown levels fall back to "OR".
            ' As in the selection keys in SequenceSearch, "INI" has the "PI" prefix here.
            Select Case strLevel
                Case "PRG", "SPG"
                    strLevel = "PG"
                Case "PRJ", "SPJ"
                    strLevel = "PJ"
                Case "INI"
                    strLevel = "PI"
                Case "ORG"
                    strLevel = "OR"
                Case Else
                    strLevel = "OR"
            End Select
            intLevelID = MeetingSequence.MeetingLevelId
            ' The parent node text is the level prefix plus the level id, e.g. level "SPJ" with id
            ' 12 gives "PJ12". The new node's key is "MS" plus the sequence id.
            strNodeText = strLevel & intLevelID.ToString
            strNodeKey = "MS" & mintCurrentSequenceId.ToString

            'Add TreeNode to Treeview
            AddTreeNode(tvwMainLeft, strNodeText, strNodeKey, txtSequenceTitle.Text, True)
        End If
        '
        'Reset Modified flags
        mbSequenceModified = False
        '
        'Return sucessful result
        SaveSequence = True
        ' mbSequenceModified is cleared even when no update ran. The Tag check above does not
        ' depend on that flag, so a new sequence gets its node either way.
        Cursor.Current = System.Windows.Forms.Cursors.Default
        '
        Exit Function
        '
ErrorHandler:
        '
        ExceptionHandler()
        Exit Function
        '
    End Function

    ''' <summary>
    ''' Passes the grid's whole attendee table to Minutes.UpdateAttendeeData with the current
    ''' meeting id and user id. With no table nothing is sent, and False is returned because bResult
    ''' keeps its default.
    ''' </summary>
    Private Function SaveAttendees() As Boolean
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Save meeting attendance details for the meeting
        ''' </summary>
        ''' <returns>Boolean success</returns>
        ''' --------------------------------------------------------
        '
        Dim bResult As Boolean
        Dim mtgMeeting As New Minutes
        Dim dtAttendees As DataTable
        '
        'Get instances of Meeting object and Attendees datatable
        dtAttendees = dtgMeetingAttendees.DataSource
        '
        If Not dtAttendees Is Nothing Then
            'Update attendee details
            bResult = mtgMeeting.UpdateAttendeeData(mintCurrentMeetingId, CInt(VelvidexUser.UserID), dtAttendees)
            If bResult = False Then
                'Error updating meeting attendees
            End If
        End If
        '
        SaveAttendees = bResult

    End Function

    ''' <summary>
    ''' Each of these handlers first lets CheckDetailSave cancel the action. This tree menu handler
    ''' is the only one that passes True for bUseTreeNode.
    ''' </summary>
    Private Sub mnuTreeviewMinutesClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeviewMinutes.Click
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Search for Minutes for the selected parent hierarchy level
        ''' </summary>
        ''' --------------------------------------------------------
        '
        'Exit if cancelling save
        If CheckDetailSave() = False Then Exit Sub
        '
        Call SequenceSearch(True)
        '
    End Sub

    ''' <summary>
    ''' Same path as the search button: after CheckDetailSave, a search with bUseTreeNode False.
    ''' </summary>
    Private Sub mnuTreeviewNewMeeting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeviewNewMeeting.Click
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Search for a Meeting Sequence (or highest hierarchy level)
        ''' </summary>
        ''' --------------------------------------------------------
        '
        'Exit if cancelling save
        If CheckDetailSave() = False Then Exit Sub
        '
        Call SequenceSearch(False)
        '
    End Sub

    Private Sub mnuMainOpenMinutes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuMainOpenMinutes.Click
        '
        'Exit if cancelling save
        If CheckDetailSave() = False Then Exit Sub
        '
        Call SequenceSearch(False)
        '
    End Sub

    Private Sub btnSequenceSearchClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSequenceSearch.Click
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Search for a Meeting Sequence (or highest hierarchy level)
        ''' </summary>
        ''' --------------------------------------------------------
        '
        'Exit if cancelling save
        If CheckDetailSave() = False Then Exit Sub
        '
        Call SequenceSearch(False)
        '
    End Sub

    ''' <summary>
    ''' Runs Search, then keeps or rebuilds the minutes view. A cancelled search either exits early,
    ''' leaving a loaded sequence untouched, or, with no sequence loaded, clears the form and
    ''' disables the action tabs. A completed search repopulates the sequence and locates the tree
    ''' node for the chosen hierarchy level. Both paths that don't exit early show the minutes tab,
    ''' enable saving and clear all three modified flags.
    ''' </summary>
    Private Function SequenceSearch(Optional ByVal bUseTreeNode As Boolean = False) As Boolean
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Search for a Meeting Sequence (or highest hierarchy level)
        ''' </summary>
        ''' <param name="bUseTreeNode">Boolean</param>
        ''' --------------------------------------------------------
        '
        Dim bOK As Boolean
        Dim strTreeKey As String
        '
        'Find Projects or Programmes for which project initiators were selected (and vice-versa)
        bOK = Search(bUseTreeNode)
        '
        If bOK = False Then
            'Search cancelled - quit if a current minutes entity is selected
            If mintCurrentSequenceId = 0 Then
                tabMinutesActions.SelectedTab = tbpMinutes
                tabMinutesActions.Enabled = False
                ClearControl()
            Else
                ' Exiting here skips the tab, save-button and flag resets below, so a loaded
                ' sequence's unsaved state is kept.
                Exit Function
            End If
        Else
            'Search completed
            tabMinutesActions.Enabled = True
            ClearControl()
            PopulateMeetingSequence()
            '
            'Find selected tree node for "Minutes >>"
            Select Case mstrCurrentSelectionType
                Case "ORG"
                    strTreeKey = "OR" & mintCurrentSelectionID.ToString
                Case "PRG", "SPG"
                    strTreeKey = "PG" & mintCurrentSelectionID.ToString
                Case "PRJ", "SPJ"
                    strTreeKey = "PJ" & mintCurrentSelectionID.ToString
                Case "INI"
                    strTreeKey = "PI" & mintCurrentSelectionID.ToString
                Case Else
                    strTreeKey = "OR1"
                    '
            End Select
            '
            FindTreeNode(tvwMainLeft, tnRootNode, strTreeKey, False)
        End If
        '
        'Select minutes details
        tabMinutesActions.SelectedTab = tbpMinutes
        tabMinutesActions.Visible = True
        '
        'Hide tasks and enable saving
        tabWelleRioTasks.Visible = False
        btnBack.Visible = False
        btnSave.Enabled = True
        mnuMainSave.Enabled = True
        tbrMainSave.Enabled = True
        '
        'Reset modified flag
        mbMinutesModified = False
        ' Clearing the flags after repopulating leaves the newly loaded details marked as
        ' unchanged.
        mbSequenceModified = False
        mbActionsModified = False

    End Function

    ''' <summary>
    ''' Copies the selected action's fields from MeetingSequence.Actions into the detail controls,
    ''' loads its updates and, unless the form is read-only, enables editing. Errors go to
    ''' ExceptionHandler.
    ''' </summary>
    Private Sub lvwActionsListClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwActionsList.Click
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Select the action to be linked to a Minutes Entity
        ''' </summary>
        ''' --------------------------------------------------------
        '
        Dim mtgAction As MinutesAction
        Dim mtgActionCurrent As MinutesAction
        Dim listItem As ListViewItem
        Dim intDetailId As Integer = 0
        '
        On Error GoTo ErrorHandler
        '
        If lvwActionsList.SelectedItems.Count = 0 Then Exit Sub
        '
        'Get selected action
        listItem = lvwActionsList.SelectedItems(0)
        '
        'Find match in meeting sequence action collection
        For Each mtgAction In MeetingSequence.Actions
            ' Actions are matched by ActionId against the list item's Tag. The loop does not stop
            ' at a match, so with duplicate ids the last one fills the fields.
            If mtgAction.ActionId = Val(listItem.Tag) Then
                'Populate details
                mtgActionCurrent = mtgAction
                With mtgActionCurrent
                    txtActionCode.Text = .ActionCode.ToString
                    txtActionCode.Tag = .ActionId.ToString
                    txtActionMeetingCode.Tag = .MeetingId.ToString
                    txtActionMeetingCode.Text = GetMeetingCode(txtActionMeetingCode.Tag)
                    txtActionDetails.Text = .ActionDetails.ToString
                    ' Dates pass through FormatDate's display format and back through CDate. An
                    ' empty formatted string marks a missing target or completion date.
                    dtpActionCreated.Value = CDate(FormatDate(.ActionDate, FormatDateType.DisplayDate))
                    '
                    If Not FormatDate(.ActionTargetDate, FormatDateType.DisplayDate) = "" Then
                        dtpActionTarget.Value = CDate(FormatDate(.ActionTargetDate, FormatDateType.DisplayDate))
                        dtpActionTarget.Checked = True
                    Else
                        ' For a missing date the picker is given the current time and left
                        ' unchecked, showing no date set.
                        dtpActionTarget.Value = Now
                        dtpActionTarget.Checked = True
                        dtpActionTarget.Checked = False
                    End If
                    '
                    If Not FormatDate(.ActionActualDate, FormatDateType.DisplayDate) = "" Then
                        dtpActionCompletion.Value = CDate(FormatDate(.ActionActualDate, FormatDateType.DisplayDate))
                        dtpActionCompletion.Checked = True
                    Else
                        dtpActionCompletion.Value = Now
                        dtpActionCompletion.Checked = True
                        dtpActionCompletion.Checked = False
                    End If
                    '
                    cboActionOwner.SelectedValue = .ActionOwner.ToString
                    cboActionStatus.SelectedValue = .ActionStatus
                    cboActionPriority.SelectedValue = .ActionPriority
                    '
                End With
            End If
        Next
        '
        'Populate action updates
        PopulateActionUpdates()


        'Enable relevant controls
        If mbReadOnly = False Then
            ' The action buttons and detail group are enabled only when mbReadOnly is False.
            btnActionNew.Enabled = True
            btnActionUpdate.Enabled = True
            btnActionRemove.Enabled = True
            grpActionDetails.Enabled = True
        End If

        'Reset modified check
        mbActionsModified = False
        '
        Exit Sub
        '
ErrorHandler:
        '
        ExceptionHandler()
        Exit Sub
        '
    End Sub

    ''' <summary>
    ''' Finds a minute's code by matching the id against the Tags of lvwMinutesList items. It
    ''' returns the text of the last match, or an empty string when the id is empty or not found.
    ''' </summary>
    Private Function GetMeetingCode(ByVal strMeetingID As String) As String
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Get the meeting code of a specified meeting ID
        ''' </summary>
        ''' <param name="strMeetingID">String</param>
        ''' --------------------------------------------------------
        '
        Dim listItem As ListViewItem
        Dim strMeeting As String = ""
        '
        If Not strMeetingID = "" Then
            For Each listItem In lvwMinutesList.Items
                If listItem.Tag = strMeetingID Then strMeeting = listItem.Text
            Next
        End If
        Return strMeeting
        '

    End Function

    ''' <summary>
    ''' Columns 3, 4 and 5 are flagged as dates for ColumnClick, and 0 is passed as the text column
    ''' position.
    ''' </summary>
    Private Sub lvwActionsListColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwActionsList.ColumnClick
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Event to cater for user clicks of listview column headers
        ''' </summary>
        ''' --------------------------------------------------------
        '
        Dim intTextColumn As Integer = 0   'Before column position to ignore (usually graphic)
        Dim bSetDates As Boolean
        '
        If e.Column = 3 Or e.Column = 4 Or e.Column = 5 Then bSetDates = True
        Call ColumnClick(lvwActionsList, e.Column, bSetDates, intTextColumn)

    End Sub

    ''' <summary>
    ''' Clearing on an empty selection stops a deselected action's details from staying in the
    ''' fields.
    ''' </summary>
    Private Sub lvwActionsListSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwActionsList.SelectedIndexChanged
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Clear action details if no action is selected
        ''' </summary>
        ''' --------------------------------------------------------
        '
        If lvwActionsList.SelectedItems.Count = 0 Then ClearActionsFields()
        '
    End Sub

    ''' <summary>
    ''' Asks for confirmation, removes the selected item from the list and deletes the action
    ''' through SaveActions when its Tag gives a non-zero id. It then selects a neighbouring row.
    ''' </summary>
    Private Sub btnActionRemoveClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnActionRemove.Click
        ''' --------------------------------------------------------
        ''' <summary>
        ''' Remove selected Action from Action List and database
        ''' </summary>
        ''' --------------------------------------------------------
        '
        Dim intAction, intIndex As Integer
        Dim listItem As ListViewItem
        '
        'Get confirmation of removal
        Dim Response As MsgBoxResult
        '
        Response = MsgBox("Are you sure you wish to proceed with deleting the selected item?", vbYesNo + vbExclamation, "WelleRio")
        If Not Response = MsgBoxResult.Yes Then Exit Sub
        '
        listItem = lvwActionsList.SelectedItems(0)
        '
        If Not listItem Is Nothing Then
            intIndex = listItem.Index
            intAction = Val(listItem.Tag)
            lvwActionsList.Items.Remove(listItem)
        End If
        '
        'Remove action from database
        If Not intAction = 0 Then
            ' RefreshActions runs only after a database delete; a Tag that gives 0 skips both
            ' calls.
            SaveActions(UpdateAction.Delete, intAction)
            RefreshActions()
        End If
        '
        'Highlight next row
        If Not lvwActionsList.Items.Count = 0 Then
            ' The removed row's index now points at the row that followed it; if the removed row
            ' was last, the new last row is chosen. E.g. with 3 rows, removing index 2 leaves 2
            ' rows and selects index 1, while removing index 0 selects the new index 0.
            If intIndex > lvwActionsList.Items.Count - 1 Then   'Last one - no row to move to below
                lvwActionsList.Items(lvwActionsList.Items.Count - 1).Selected = True
            Else
                lvwActionsList.Items(intIndex).Selected = True
            End If
            '
            lvwActionsListClick(lvwActionsList, New EventArgs)
            ' lvwActionsListClick is called directly so the detail fields show the newly selected
            ' action.
            lvwActionsList.Focus()
        End If
        '
    End Sub

End Class
