' Manages the actions and meeting-minutes parts of the main form, and assigns action owners a
' tracked task plus an email. Button and list handlers check the form fields, then call
' SaveActions or SaveMinutes. These copy the fields into the in-memory MeetingSequence
' collections, set added, modified or deleted flags, and persist through ActionsUpdate or
' MinutesUpdate. RefreshActions and RefreshMinutes then reload the collection for
' mintCurrentSequenceId and rebuild the list views, which the handlers search by item Tag to
' reselect a row. A Tag of "NEW" on a code textbox marks an unsaved record, and every save first
' requires mintCurrentSequenceId to match the sequence id shown on the form.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Actions"

    ' Updates this action
    Private Sub btnActionUpdateClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActionUpdate.Click
        ' Starts at 0 so the scan for the highest tag finds the largest id; for tags "9", "12" and
        ' "15" it ends at 15, and with an empty list nothing is selected.
        Dim lngTagValue As Integer = 0
        ' Holds the status combo's SelectedIndex, not its SelectedValue; that index is what gets
        ' written to the linked task.
        Dim lngActionStatus As Integer
        Dim blnAction As Boolean = False
        Dim strAction As String
        Dim lviActionItem As ListViewItem

        'If all fields have been completed, add info to db
        If txtActionDetails.Text = "" Then
            ' Details are checked before the code, so when both are empty only the details prompt
            ' appears.
            MsgBox("Please enter details for the action.", MsgBoxStyle.Information, "WelleRio")
            txtActionDetails.Focus()
            Exit Sub
        ElseIf txtActionCode.Text = "" Then
            MsgBox("Please enter a code for the action.", MsgBoxStyle.Information, "WelleRio")
            txtActionCode.Focus()
            Exit Sub
        End If

        'Determine whether adding or updating
        If txtActionCode.Tag = "NEW" Then
            ' A "NEW" tag comes from btnActionNewClick; any other tag is taken as the stored
            ' action id.
            blnAction = True
        Else
            strAction = txtActionCode.Tag
            lngActionStatus = cboActionStatus.SelectedIndex
        End If

        'If adding then call add routine, else call update routine
        If blnAction = True Then
            ' Add passes id 0 because the record has no id until the database assigns one;
            ' SaveActions also skips the update log for adds.
            SaveActions(Velvidex.UpdateAction.Add, 0)
        Else
            'Call update routine
            SaveActions(Velvidex.UpdateAction.Update, Val(strAction))

            ' Only existing actions can already have a task, so the linked task's status and
            ' details are rewritten here in the same "Ref: code (level): details" shape that
            ' btnAssignActionTaskClick first stores.
            UpdateTaskStatus(Val(strAction), lngActionStatus, "Ref: " & txtActionCode.Text & " (" & txtSequenceLevelName.Text & "): " & VelvidexUtilities.FormatSingleLineDisplay(txtActionDetails.Text))
        End If

        ' Reloading from the database clears the fields and rebuilds the list, so a new action now
        ' appears with its assigned id as its Tag.
        RefreshActions()

        'If adding, select the one just added (it would have the highest tag value)
        If blnAction = True Then
            ' New ids are assumed to be the highest, so the largest tag value marks the row just
            ' added.
            For Each lviActionItem In lvwActionsList.Items
                If Val(lviActionItem.Tag) > lngTagValue Then
                    lngTagValue = Val(lviActionItem.Tag)
                End If
            Next

            For Each lviActionItem In lvwActionsList.Items
                If Val(lviActionItem.Tag) = lngTagValue Then
                    lviActionItem.Selected = True
                    lviActionItem.EnsureVisible()
                    ' Calling the click handler directly loads the reselected row back into the
                    ' detail fields that RefreshActions cleared.
                    lvwActionsListClick(lvwActionsList, New System.EventArgs)
                    lvwActionsList.Focus()
                    Exit For
                End If
            Next
        Else
            For Each lviActionItem In lvwActionsList.Items
                ' Tag and the saved id string are compared as text, matching the value captured
                ' before the refresh.
                If lviActionItem.Tag = strAction Then
                    lviActionItem.Selected = True
                    lviActionItem.EnsureVisible()
                    lvwActionsListClick(lvwActionsList, New System.EventArgs)
                    lvwActionsList.Focus()
                    Exit For
                End If
            Next
        End If

        ' Once a record has been saved there is something to remove, so the remove button is made
        ' available.
        If Not btnActionRemove.Enabled Then btnActionRemove.Enabled = True
    End Sub

    ' Creates new action
    Private Sub btnActionNewClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActionNew.Click
        ' Actions need a saved sequence and a saved meeting; a meeting tag that is "NEW" or
        ' evaluates to 0 counts as no meeting.
        If txtSequenceId.Tag = "NEW" Then
            MsgBox("Please save the new meeting sequence before adding actions.", MsgBoxStyle.Exclamation, "WelleRio")
            Exit Sub
        ElseIf txtMeetingCode.Tag = "NEW" _
            Or Val(txtMeetingCode.Tag) = 0 Then
            MsgBox("Please select a meeting before creating this action.", MsgBoxStyle.Exclamation, "WelleRio")
            Exit Sub
        End If

        'Clear all action fields
        ClearActionsFields()

        'Assign temporary value to flag new action
        txtActionCode.Tag = "NEW"
        ' The new action takes the current meeting's code and id; SaveActions later reads the id
        ' from this Tag as the action's MeetingId.
        txtActionMeetingCode.Text = txtMeetingCode.Text
        txtActionMeetingCode.Tag = txtMeetingCode.Tag
        ' The created date defaults to the meeting date and the status to "O" until the user
        ' changes them.
        dtpActionCreated.Value = dtpMeetingDate.Value
        cboActionStatus.SelectedValue = "O"
        btnActionUpdate.Enabled = True
        grpActionDetails.Enabled = True

        'Set flag to indicate to form that a new item has been added
        mbActionsModified = True
    End Sub

    ' Updates the status and details of the task linked to an action
    Private Sub UpdateTaskStatus(ByVal intActionId As Integer, ByVal intStatus As Integer, ByVal strDetails As String)
        ' Built as text and converted to String only when passed to the executor.
        Dim strSql As Object

        ' Single quotes in the details are doubled so the text stays inside its SQL string
        ' literal; the row is found by the action id held in tskChildTableItemId.
        strSql = "update tskTaskList" _
            & " set tskTaskCompleted=" & intStatus.ToString _
            & ", tskTaskDetails='" & strDetails.Replace("'", "''") & "'" _
            & " where tskChildTableItemId=" & intActionId.ToString

        Call VelvidexUtilities.ExecuteSqlString(CType(strSql, String))

    End Sub

    ' Saves the actions
    Private Function SaveActions(Operation As Velvidex.UpdateAction, Optional intItemId As Integer = 0) As Boolean

        ' Any runtime error jumps to SaveActionErr, which reports it and returns False.
        On Error GoTo SaveActionErr

        Dim blnDataToSave As Boolean
        Dim objAction As CalreTia.MinutesAction
        ' Left at 0 for update and delete, so only adds skip the update log.
        Dim intActionUpdates As Integer '-1 indicates no updates to action

        SaveActions = False

        'Check data integrity
        If txtSequenceId.Text = "NEW" Then Exit Function

        ' The in-memory sequence must be set and equal to the displayed id; with
        ' mintCurrentSequenceId 7, a field showing "7" passes and "8" is refused before anything
        ' is written.
        If (mintCurrentSequenceId = 0 _
            Or mintCurrentSequenceId <> Val(txtSequenceId.Text)) Then
            MsgBox("An error has occurred in updating this item - identity mismatch.", MsgBoxStyle.Exclamation, "WelleRio")
            Exit Function
        End If

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Deletion only flags matching records; ActionsUpdate performs the database change, and
        ' the loop goes on past a match, so every record with that id is flagged.
        If Operation = Velvidex.UpdateAction.Delete Then

            'Mark the relevant record as deleted
            For Each objAction In MeetingSequence.Actions
                With objAction
                    If intItemId = .ActionId Then
                        .ActionDeleted = True
                        blnDataToSave = True
                    End If
                End With
            Next

        Else

            'Create new item 
            If Operation = Velvidex.UpdateAction.Add Then
                ' The new object is added to the collection only after its fields are filled,
                ' further down.
                objAction = New CalreTia.MinutesAction
                blnDataToSave = True
                intActionUpdates = -1
            Else
                'Find existing item on Collection 
                For Each objAction In MeetingSequence.Actions
                    ' If no record has this id, blnDataToSave stays False and nothing is written.
                    ' Exit For keeps objAction on the match.
                    If objAction.ActionId = intItemId Then
                        blnDataToSave = True
                        Exit For
                    End If
                Next
            End If

            'Update item on collection
            If blnDataToSave Then
                ' The same field copy serves adds and updates, so both store exactly what the form
                ' shows.
                With objAction
                    .MeetingSequenceId = mintCurrentSequenceId
                    .MeetingId = Val(txtActionMeetingCode.Tag)
                    .ActionDetails = txtActionDetails.Text
                    .ActionCode = txtActionCode.Text
                    .ActionOwner = CType(cboActionOwner.SelectedValue, Integer)
                    .ActionStatus = cboActionStatus.SelectedValue
                    .ActionPriority = cboActionPriority.SelectedValue
                    .ActionDate = CType(dtpActionCreated.Text, Date)
                    ' An unchecked date picker is stored as the midnight date literal, which this
                    ' code uses as "no date"; the minutes loader treats that value the same way.
                    .ActionTargetDate = IIf(dtpActionTarget.Checked, dtpActionTarget.Text, #12:00:00 AM#)
                    .ActionActualDate = IIf(dtpActionCompletion.Checked, dtpActionCompletion.Text, #12:00:00 AM#)
                    .ActionModifiedBy = CType(Velvidex.VelvidexUser.UserID, Integer)
                    .ActionModified = True

                    If Operation = Velvidex.UpdateAction.Add Then
                        'Set flag to add record
                        .ActionAdded = True
                        ' The ActionAdded flag set above lets the collection insert this record
                        ' instead of updating one.
                        MeetingSequence.Actions.Add(objAction)
                    End If
                End With
            End If
        End If

        'Update the collection and database
        If blnDataToSave Then
            ' ActionsUpdate persists every flagged record in the collection; only its success
            ' makes the function return True.
            If MeetingSequence.ActionsUpdate Then
                SaveActions = True
            Else
                MsgBox("An error has occurred during the update of the database.", MsgBoxStyle.Critical, "WelleRio")
            End If
        End If

        ' The update log runs after updates and deletes even when no matching record was found or
        ' the database update failed.
        If Not intActionUpdates = -1 Then
            ' Update updates log
            SaveActionUpdates()
        End If

        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Function

SaveActionErr:
        SaveActions = False
        VelvidexUtilities.ExceptionHandler()
        MsgBox("An error has occurred during database update.", MsgBoxStyle.Critical, "WelleRio")
        Exit Function

    End Function

    ' Refreshes the actions
    Private Function RefreshActions() As Boolean
        'Blank out the current item
        ClearActionsFields()
        ' Reloads from the database for the current sequence, so the list reflects stored ids and
        ' drops deleted records.
        MeetingSequence.RetrieveActions(mintCurrentSequenceId)
        PopulateActionsList()

    End Function

#End Region

#Region "Minutes"

    ' Populate fields for selected minutes record
    Private Sub lvwMinutesListClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMinutesList.Click
        Dim lviCurrent As ListViewItem
        Dim objMinute As CalreTia.Minute
        Dim intCounter As Integer = 0

        ' Any runtime error ends the handler at ErrorHandler with no message and with the fields
        ' partly filled.
        On Error GoTo ErrorHandler

        ' Clicking empty space leaves no selection, so nothing is loaded.
        If lvwMinutesList.SelectedItems.Count = 0 Then Exit Sub

        'Find the selected item on Collection and display
        lviCurrent = lvwMinutesList.SelectedItems.Item(0)

        ' Minutes are matched on MeetingId held in the list item's Tag; the loop goes on past a
        ' match, so the last matching record wins.
        For Each objMinute In MeetingSequence.Minutes
            If objMinute.MeetingId = Val(lviCurrent.Tag) Then

                With objMinute
                    txtMeetingCode.Text = .MeetingCode.ToString
                    txtMeetingCode.Tag = .MeetingId.ToString
                    txtMeetingNotes.Text = .MeetingNotes.ToString
                    txtMeetingNotes.Enabled = True
                    ' The current meeting id is stored before the dependent lists are rebuilt
                    ' below.
                    mintCurrentMeetingId = .MeetingId
                    txtMeetingActualLocation.Text = .MeetingActualVenue.ToString
                    ' The stored date is turned into display text and parsed back for the picker.
                    dtpMeetingDate.Value = CDate(VelvidexUtilities.FormatDate(.MeetingDate, FormatDateType.DisplayDate))
                    dtpMeetingExpectedStart.Value = .MeetingExpectedStart
                    dtpMeetingExpectedEnd.Value = .MeetingExpectedEnd
                    ' The midnight literal marks a time that was never recorded.
                    If .MeetingActualStart <> #12:00:00 AM# Then
                        dtpMeetingActualStart.Value = .MeetingActualStart
                        dtpMeetingActualStart.Checked = True
                    Else
                        ' With no recorded time the picker shows the present and ends unchecked,
                        ' so a later save writes the midnight marker back instead of a made-up
                        ' time.
                        dtpMeetingActualStart.Value = CDate(VelvidexUtilities.FormatDate(Now, 3))
                        dtpMeetingActualStart.Checked = True
                        dtpMeetingActualStart.Checked = False
                    End If
                    If .MeetingActualEnd <> #12:00:00 AM# Then
                        dtpMeetingActualEnd.Value = .MeetingActualEnd
                        dtpMeetingActualEnd.Checked = True
                    Else
                        dtpMeetingActualEnd.Value = CDate(VelvidexUtilities.FormatDate(Now, 3))
                        dtpMeetingActualEnd.Checked = True
                        dtpMeetingActualEnd.Checked = False
                    End If

                    cboMeetingMinutesCreatedBy.SelectedValue = .MeetingMinutesCreatedBy.ToString

                End With

                ' After a meeting is loaded, its attendees, actions and documents lists are
                ' rebuilt and their detail fields cleared.
                Call PopulateAttendees()
                ClearActionsFields()
                Call PopulateActionsList()
                ClearDocumentsFields()
                Call PopulateDocumentsList()

            End If
        Next

        ' In read-only mode the edit controls stay in whatever state they had.
        If Not Velvidex.mbReadOnly Then
            btnMinutesNew.Enabled = True
            btnMinutesRemove.Enabled = True
            grpMinutesDetails.Enabled = True
        End If

        ' The fields were just loaded from stored data, so there are no unsaved edits.
        mbMinutesModified = False
        Exit Sub

ErrorHandler:
    End Sub

    ' Sort the minutes based on the user's desired column
    Private Sub lvwMinutesListColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwMinutesList.ColumnClick

        Dim blnNumeric As Boolean = False
        Dim intSortKeyFirstDigit As Integer = 0

        ' Only column 1 is sorted as numbers; the zero width means no padding is applied.
        If (e.Column = 1) Then
            blnNumeric = True
            'to have numeric values sorted properly, enter the number of digits of greatest numeric identifier
            'eg: sortKeyFirstDigit = 3 value 99 becomes "099"
        End If

        Call VelvidexUtilities.ColumnClick(lvwMinutesList, e.Column, blnNumeric, intSortKeyFirstDigit)

    End Sub

    ' Controls display on minutes tab
    Private Sub lvwMinutesListSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwMinutesList.SelectedIndexChanged
        ' Losing the selection blanks the detail fields so they cannot be saved against a record
        ' that is no longer selected.
        If lvwMinutesList.SelectedItems.Count = 0 Then
            ClearMinutesFields()
        End If
    End Sub

    'Removes minutes and related items
    Private Sub btnMinutesRemoveClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinutesRemove.Click
        Dim intMinutesId, intItemIndex As Integer

        'Confirm removal
        Dim ans As MsgBoxResult = MsgBox("Are you sure you wish to proceed with deleting the selected item?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "WelleRio")
        If Not ans = MsgBoxResult.Yes Then Exit Sub

        'Store the index for the item deleted on the list
        Dim lviItem As ListViewItem = lvwMinutesList.SelectedItems(0)
        If Not lviItem Is Nothing Then
            ' The old position is kept so that, after the refresh, the item that followed the
            ' removed one can be selected.
            intItemIndex = lviItem.Index
            intMinutesId = CType(Val(lviItem.Tag), Integer)
            lvwMinutesList.Items.Remove(lviItem)
        End If

        ' A tag that evaluates to 0 has no stored record, so nothing is saved or reloaded.
        If Not intMinutesId = 0 Then
            SaveMinutes(Velvidex.UpdateAction.Delete, intMinutesId)
            RefreshMinutes()
        End If

        'Select the item following the index of the listview
        If lvwMinutesList.Items.Count <> 0 Then
            ' With 5 items and index 4 removed, 4 remain, and 4 > 3 selects the last item;
            ' removing index 1 selects the new item 1, the one that followed.
            If intItemIndex > lvwMinutesList.Items.Count - 1 Then
                lvwMinutesList.Items(lvwMinutesList.Items.Count - 1).Selected = True
            Else
                lvwMinutesList.Items(intItemIndex).Selected = True
            End If
            ' Calling the click handler directly loads the newly selected minutes into the fields.
            lvwMinutesListClick(lvwMinutesList, New System.EventArgs)
            lvwMinutesList.Focus()
        End If

    End Sub

    ' Save minutes details
    Private Function UpdateCurrentMinute() As Boolean
        Dim intItemIndex As Integer = 0
        Dim blnAdd As Boolean = False
        Dim strMinuteId As String
        Dim blnUpdate As Boolean

        'Determine whether adding or updating
        If txtMeetingCode.Tag = "NEW" Then
            ' A "NEW" tag comes from btnMinutesNewClick; any other tag is the stored meeting id.
            blnAdd = True
        Else
            strMinuteId = txtMeetingCode.Tag
        End If

        'If adding then call add routine, else call update routine
        If blnAdd Then
            blnUpdate = SaveMinutes(Velvidex.UpdateAction.Add, 0)
        Else
            blnUpdate = SaveMinutes(Velvidex.UpdateAction.Update, Val(strMinuteId))
        End If

        ' Attendees are saved only for an existing meeting, which already has an id to attach them
        ' to.
        If Not blnAdd Then SaveAttendees()

        ' The result reflects only the minutes save, not the attendee save.
        UpdateCurrentMinute = blnUpdate

    End Function

    ' Create a new minute
    Private Sub btnMinutesNewClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinutesNew.Click
        If txtSequenceId.Tag = "NEW" Then
            MsgBox("Please save the new meeting sequence before adding Minutes.", MsgBoxStyle.Exclamation, "WelleRio")
            Exit Sub
        End If

        'Clear out all fields from the various tabs associated with meeting minutes
        ClearMinutesFields()
        ClearDocumentsFields()
        ' The document list is emptied as well as its fields, so no documents from the previous
        ' meeting stay shown.
        lvwDocuments.Items.Clear()

        'Assign temporary value to flag new minutes
        txtMeetingCode.Tag = "NEW"
        grpMinutesDetails.Enabled = True

        'Set flag to indicate to form that a new item has been added
        mbMinutesModified = True
    End Sub

    ' Save changes to each minute
    Private Function SaveMinutes(Operation As Velvidex.UpdateAction, Optional intItemId As Integer = 0) As Boolean

        ' Any runtime error jumps to SaveMinuteErr, which reports it and leaves mbMinutesModified
        ' unchanged.
        On Error GoTo SaveMinuteErr

        Dim blnDataToSave As Boolean
        Dim objMinute As CalreTia.Minute

        SaveMinutes = False

        'Check data integrity
        If txtSequenceId.Text = "NEW" Then Exit Function

        ' Same identity check as for actions: the loaded sequence must match the one displayed.
        If (mintCurrentSequenceId = 0 _
            Or mintCurrentSequenceId <> Val(txtSequenceId.Text)) Then
            MsgBox("An error has occurred in updating this item - identity mismatch.", MsgBoxStyle.Exclamation, "WelleRio")
            Exit Function
        End If

        ' Deletion only flags matching minutes; MinutesUpdate applies the change.
        If Operation = Velvidex.UpdateAction.Delete Then

            'Mark the relevant record as deleted
            For Each objMinute In MeetingSequence.Minutes
                With objMinute
                    If intItemId = .MeetingId Then
                        .MeetingDeleted = True
                        blnDataToSave = True
                    End If
                End With
            Next

        Else

            'Create new item 
            If Operation = Velvidex.UpdateAction.Add Then
                objMinute = New CalreTia.Minute
                blnDataToSave = True
            Else
                'Find existing item on Collection 
                For Each objMinute In MeetingSequence.Minutes
                    If objMinute.MeetingId = intItemId Then
                        blnDataToSave = True
                        Exit For
                    End If
                Next
            End If

            'Update item on collection
            If blnDataToSave Then
                With objMinute
                    .MeetingSequenceId = mintCurrentSequenceId
                    .MeetingNotes = txtMeetingNotes.Text
                    .MeetingCode = txtMeetingCode.Text
                    .MeetingActualVenue = txtMeetingActualLocation.Text
                    .MeetingMinutesCreatedBy = CType(cboMeetingMinutesCreatedBy.SelectedValue, Integer)
                    .MeetingDate = CType(dtpMeetingDate.Text, Date)
                    ' Each time picker supplies only its time, joined to the meeting date text, so
                    ' a 09:30 start becomes 09:30 on the meeting's date.
                    .MeetingExpectedStart = CType(dtpMeetingDate.Text & " " & dtpMeetingExpectedStart.Text, DateTime)
                    .MeetingExpectedEnd = CType(dtpMeetingDate.Text & " " & dtpMeetingExpectedEnd.Text, DateTime)
                    ' An unchecked actual-time picker stores the midnight marker that
                    ' lvwMinutesListClick reads as "not recorded".
                    .MeetingActualStart = IIf(dtpMeetingActualStart.Checked, CType(dtpMeetingDate.Text & " " & dtpMeetingActualStart.Text, DateTime), #12:00:00 AM#)
                    .MeetingActualEnd = IIf(dtpMeetingActualEnd.Checked, CType(dtpMeetingDate.Text & " " & dtpMeetingActualEnd.Text, DateTime), #12:00:00 AM#)
                    .MeetingModifiedBy = CType(Velvidex.VelvidexUser.UserID, Integer)
                    .MeetingModified = True

                    If Operation = Velvidex.UpdateAction.Add Then
                        'Set flag to add record
                        .MeetingAdded = True
                        ' The new record joins the collection flagged as added, so MinutesUpdate
                        ' inserts it.
                        MeetingSequence.Minutes.Add(objMinute)
                    End If
                End With
            End If
        End If

        'Update the collection and database
        If blnDataToSave Then
            ' MinutesUpdate persists all flagged minutes; a failure leaves SaveMinutes False.
            If MeetingSequence.MinutesUpdate Then
                SaveMinutes = True
            Else
                MsgBox("Could not update meeting minutes details.", MsgBoxStyle.Critical, "WelleRio")
            End If
        End If

        ' The flag is cleared only when the save succeeded, so unsaved edits stay flagged.
        If SaveMinutes Then mbMinutesModified = False
        Exit Function

SaveMinuteErr:
        SaveMinutes = False
        VelvidexUtilities.ExceptionHandler()
        MsgBox("An error has occurred during database update.", MsgBoxStyle.Critical, "WelleRio")

    End Function

    ' Update minutes
    Private Function RefreshMinutes() As Boolean
        ClearMinutesFields()
        ' Reloads the minutes for the current sequence and rebuilds the list, dropping deleted
        ' records.
        MeetingSequence.RetrieveMinutes(mintCurrentSequenceId)
        PopulateMinutesList()
    End Function

#End Region

#Region "Assignment"

    'Assign Meeting Action review tasks
    Private Sub btnAssignActionTaskClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssignActionTask.Click
        ' Any runtime error jumps to ErrorHandler, which restores the cursor and reports failure.
        On Error GoTo ErrorHandler
        Dim strMessage As String
        Dim strSubject As String
        Dim strTaskDetails As String
        Dim mUserName As String
        Dim tkTask As New CalreTia.Task

        ' Checks run in order: code, owner, details, then target date; the first failure focuses
        ' its field and stops.
        If txtActionCode.Text = "" Then
            MsgBox("Please enter the reference code for the action before assigning task.", MsgBoxStyle.Information, "WelleRio")
            txtActionCode.Focus()
            Exit Sub
        ElseIf Val(cboActionOwner.SelectedValue) = 0 Then
            MsgBox("Please select a person to assign the action to.", MsgBoxStyle.Exclamation, "WelleRio")
            cboActionOwner.Focus()
            Exit Sub
        ElseIf txtActionDetails.Text = "" Then
            MsgBox("Please enter a description for the action before assigning this task.", MsgBoxStyle.Information, "WelleRio")
            txtActionDetails.Focus()
            Exit Sub
        ElseIf Not dtpActionTarget.Checked Then
            MsgBox("Please enter a target date for the action before assigning this task.", MsgBoxStyle.Information, "WelleRio")
            dtpActionTarget.Focus()
            Exit Sub
        End If

        'Make sure that data has been saved in case the information has not already been saved
        btnActionUpdateClick(btnActionUpdate, New System.EventArgs)
        btnAssignActionTask.Focus()

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        strSubject = "Meeting Action Assignment"
        ' The owner's selected value, as text, is passed to SendEmail as the recipient.
        mUserName = cboActionOwner.SelectedValue.ToString

        'Determine email text content
        strMessage = Trim(VelvidexUtilities.GetStringPiece(cboActionOwner.Text, 2, ",")) _
            & vbNewLine & vbNewLine & "Please note, the following action was assigned to you at the " & txtSequenceTitle.Text & " (" & txtSequenceLevelName.Text & "):" & vbNewLine & vbNewLine _
            & "- Action reference: " & txtActionCode.Text & vbNewLine _
            & "- Action required: " & VelvidexUtilities.FormatSingleLineDisplay(txtActionDetails.Text) & vbNewLine _
            & "- Target completion date: " & VelvidexUtilities.FormatDate(dtpActionTarget.Value, FormatDateType.DisplayDate) & vbNewLine _
            & "- Priority: " & cboActionPriority.Text & vbNewLine & vbNewLine _
            & "If you could provide an update before the next meeting it would be much appreciated." & vbNewLine & vbNewLine & "Thank you." & vbNewLine

        'Determine task details content
        strTaskDetails = "Ref: " & txtActionCode.Text & " (" & txtSequenceLevelName.Text & "): " & VelvidexUtilities.FormatSingleLineDisplay(txtActionDetails.Text)

        'Assign tasks
        With tkTask
            .AssignedBy = CType(Velvidex.VelvidexUser.UserID, Integer)
            .AssignedDate = Now.Date
            .AssociatedType = "MTG"
            .AssociatedID = CType(txtSequenceId.Text, Integer)
            .PersonId = CType(cboActionOwner.SelectedValue, Integer)
            .TableType = "A"
            ' The meeting id goes in TableItemID and the action id in ChildTableItemID, the column
            ' UpdateTaskStatus later uses to find this task.
            .TableItemID = CType(Val(txtActionMeetingCode.Tag), Integer)
            .ChildTableItemID = CType(Val(txtActionCode.Tag), Integer)
            .TargetDate = CType(dtpActionTarget.Text, Date)
            .TaskDetails = strTaskDetails
            ' Only the first character of the priority text is stored.
            .TaskPriority = Microsoft.VisualBasic.Left(cboActionPriority.Text, 1)
            .TaskType = Velvidex.TaskType.MeetingAction
            .TaskCompleted = False
            ' The status is the combo's index, matching what UpdateTaskStatus writes.
            .TaskStatus = cboActionStatus.SelectedIndex
            .TaskModifiedBy = CType(Velvidex.VelvidexUser.UserID, Integer)
            .TaskAdded = True
            ' A failed task save ends the handler before any email is sent.
            If Not .Update(True) Then
                MsgBox("An error has occurred assigning the current task.", MsgBoxStyle.Critical, "WelleRio")
                Exit Sub
            Else
                MsgBox("Meeting Action review details assigned.", MsgBoxStyle.Information, "WelleRio")
            End If
        End With

        ' Repaints the form before the email send.
        Me.Refresh()


        ' The send result is not acted on, so the task stays assigned whatever the email outcome.
        If Not VelvidexUtilities.SendEmail(mUserName, strSubject, strMessage) Then
        End If

        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrorHandler:

        ' The cursor is reset here because the error skipped the normal reset.
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox("An error has occurred assigning the current task.", MsgBoxStyle.Critical, "WelleRio")
    End Sub

#End Region

End Class
