Partial Public Class MinITTabControl
    Inherits System.Windows.Forms.UserControl
    '==========================================================================
    ' File:        MinITTabControl.vb
    ' Contents:    Handlers for Minutes and Actions
    '
    ' Date         Change
    ' ==========================================================================


    '########## Begin Action Handlers ##########



    '***************************************************************************
    ' Sub:         lvwActionsListColumnClick
    ' Parameters:  Sender, Event
    ' Outputs:     None
    ' Processing:  Handles column clicks in the list view by sorting. 
    '              Note that COLUMN_CLICK updates the column header imagelist as a side-effect.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Merged COLUMN_CLICK method into class
    '***************************************************************************

    Private Sub lvwActionsListColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        Dim blnDateSort As Boolean

        Dim intSpecialSort As Integer = 0

        ' Columns 3, 4 and 5 sort as dates and all other columns sort as text.
        If e.Column = 3 Or e.Column = 4 Or e.Column = 5 Then blnDateSort = True

        COLUMN_CLICK.Invoke(ActionsList, e.Column, blnDateSort, intSpecialSort)

    End Sub

    '***************************************************************************
    ' Function:    ClearActionsFields
    ' Parameters:  None
    ' Outputs:     None
    ' Processing:  Clears the action fields
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '***************************************************************************

    Public Sub ClearActionsFields()

        ActionCode.Text = ""
        ActionCode.Tag = ""

        ActionDescription.Text = ""

        ActionMeetingCode.Text = ""
        ActionMeetingCode.Tag = ""

        ActionCreated.Value = Now
        ActionTarget.Value = Now
        ActionTarget.Checked = True
        ' Setting True first makes the False assignment an actual change of state. The picker ends
        ' unchecked, and SaveActions reads an unchecked picker as "no target date".
        ActionTarget.Checked = False
        ActionCompletion.Value = Now
        ActionCompletion.Checked = True
        ' The picker ends unchecked, and SaveActions reads that as "no completion date".
        ActionCompletion.Checked = False

        ActionOwner.SelectedValue = 0
        ActionStatus.SelectedValue = 0
        ActionPriority.SelectedValue = 0

        ActionUpdates.DataSource = Nothing

        ' New actions can be started only when the form is not read-only.
        ActionNew.Enabled = Not GET_READ_ONLY.Invoke()

        ' These stay off until an action is selected or started.
        ActionUpdate.Enabled = False
        ActionRemove.Enabled = False
        ActionDetails.Enabled = False

        mbActionsModified = False

    End Sub


    '***************************************************************************
    ' Sub:         lvwActionsListSelectedIndexChanged
    ' Parameters:  Sender, Event
    ' Outputs:     None
    ' Processing:  Handles changes in the selection of items in the list view.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '* 10/08/2009      / Removed commented-out calls, streamlined
    '***************************************************************************

    Private Sub lvwActionsListSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The fields are cleared only when the selection becomes empty.
        If ActionsList.SelectedItems.Count = 0 Then ClearActionsFields()

    End Sub

    '***************************************************************************
    ' Procedure : SaveActionUpdates
    ' Parameters: None
    ' Outputs   : Boolean
    ' Processing: Saves action updates
    '***************************************************************************

    Private Function SaveActionUpdates() As Boolean

        Dim objActions As New MinutesActions

        Dim dtData As DataTable
        ' Val returns 0 for "" and for "NEW", so a cleared or not yet saved action has no action
        ' id and nothing is written.
        Dim intActionId As Integer = Val(ActionCode.Tag)

        If intActionId = 0 Then
            Exit Function
        Else
            dtData = CType(ActionUpdates.DataSource, DataTable)
            ' Without a bound table nothing is written, and the function returns False.
            If Not dtData Is Nothing Then
                SaveActionUpdates = objActions.UpdateActionUpdateData(intActionId, mintCurrentSequenceId, GET_USER.Invoke.UserID, dtData)
            End If
        End If

    End Function

    '***************************************************************************
    ' Sub:         SaveActions
    ' Parameters:  Operation
    ' Outputs:     Boolean
    ' Processing:  Updates object details in database.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '* 08/09/2007      / Correct processing so that controls with no values are set to
    '* appropriate type values.
    '***************************************************************************

    Private Function SaveActions(ByVal Operation As UpdateAction, Optional ByVal intItemId As Integer = 0) As Boolean

        On Error GoTo ErrorHandler

        Dim objAction As MinutesAction
        Dim intUpdateItemRow As Integer
        Dim blnFound As Boolean

        'if new form is unsaved, ie no key then exit
        If SequenceId.Text = "NEW" Then Exit Function

        ' Zero means no sequence is loaded. A SequenceId text that differs from the loaded id
        ' means the form and the data are out of step, so nothing is saved.
        If mintCurrentSequenceId = 0 Or (mintCurrentSequenceId <> Val(SequenceId.Text)) Then
            MsgBox("An error has occurred in updating this item - identity mismatch.", vbExclamation, SETTINGS.MsgCaption)
            Exit Function
        End If

        'set cursor to hourglass
        Cursor.Current = Cursors.WaitCursor

        'search for component name in object array and replace with data in text boxes...
        'only save if it exists... set flag accordingly

        If Operation = UpdateAction.Delete Then

            ' A delete only sets the ActionDeleted flag; ActionsUpdate below does the database
            ' work. There is no Exit For, so every action with this id is flagged.
            For Each objAction In Me.MeetingSequence.Actions
                With objAction
                    If intItemId = .ActionId Then
                        .ActionDeleted = True
                        blnFound = True
                    End If
                End With
            Next

        Else
            If Operation = UpdateAction.Add Then
                objAction = New MinutesAction
                blnFound = True
                ' -1 marks this call as an Add for the test at the end of the function.
                intUpdateItemRow = -1
            Else 'if it's an update then retrieve the object
                'get the object from the collection that matches the selected list item
                For Each objAction In Me.MeetingSequence.Actions
                    ' If no action matches, blnFound stays False. No fields are copied, nothing is
                    ' written, and the function returns False.
                    If objAction.ActionId = intItemId Then
                        blnFound = True
                        Exit For
                    End If
                Next
            End If

            If blnFound Then
                With objAction
                    .MeetingSequenceId = mintCurrentSequenceId
                    .MeetingId = Val(ActionMeetingCode.Tag)
                    .ActionDetails = ActionDescription.Text
                    .ActionCode = ActionCode.Text

                    .ActionOwner = ActionOwner.SelectedValue
                    .ActionStatus = ActionStatus.SelectedValue
                    .ActionPriority = ActionPriority.SelectedValue

                    .ActionDate = ActionCreated.Text
                    ' An unchecked picker is stored as Date.MinValue, meaning no target date. IIf
                    ' evaluates both branches, so the Text value is read even when it is not used.
                    .ActionTargetDate = IIf(ActionTarget.Checked, ActionTarget.Text, Date.MinValue)
                    ' An unchecked completion picker is stored as Date.MinValue, meaning the
                    ' action is not yet completed.
                    .ActionActualDate = IIf(ActionCompletion.Checked, ActionCompletion.Text, Date.MinValue)

                    .ActionModifiedBy = GET_USER.Invoke.UserID
                    .ActionModified = True

                    If Operation = UpdateAction.Add Then
                        .ActionAdded = True
                        ' The new object joins the collection only after all its fields are set,
                        ' with ActionAdded marking it for insert.
                        MeetingSequence.Actions.Add(objAction)
                    End If
                End With
            End If
        End If

        If blnFound Then
            ' ActionsUpdate persists every flagged object in the collection. On failure the user
            ' sees a message and the function returns False.
            If Me.MeetingSequence.ActionsUpdate() Then
                SaveActions = True
            Else
                MsgBox("An error has occurred during the update of the database.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
            End If
        End If

        ' intUpdateItemRow is -1 only for an Add and 0 otherwise, so Not -1 = 0 skips this call
        ' and Not 0 = -1 runs it. Action updates are therefore saved only after an Update or a
        ' Delete, never straight after an Add.
        If Not intUpdateItemRow Then SaveActionUpdates()

        Cursor.Current = Cursors.Default

        Exit Function

' Any run-time error returns False, and the cursor is restored here because the normal reset above
' is skipped.
ErrorHandler:
        SaveActions = False
        Call ExceptionHandler()
        MsgBox("An error has occurred during database update.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Function

    End Function

    '***************************************************************************
    ' Sub:         RefreshActions
    ' Parameters:  Outcome opt
    ' Outputs:     None
    ' Processing:  Refreshes action details from database and repopulates the list.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Fixed handling of reference lists.
    '***************************************************************************

    Private Function RefreshActions() As Boolean

        ' The fields are cleared before reloading so no stale selection remains in the controls.
        ClearActionsFields()

        Me.MeetingSequence.RetrieveActions(mintCurrentSequenceId)

        'repopulate the minutes actions list
        PopulateActionsList()

    End Function

    '***************************************************************************
    ' Sub:         btnActionRemoveClick
    ' Parameters:  Sender, Event
    ' Outputs:     Nothing
    ' Processing:  Deletes the selected action after confirmation and then
    '              reselects the nearest remaining item in the list.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '***************************************************************************

    Private Sub btnActionRemoveClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim item As ListViewItem
        Dim intIndex As Integer
        Dim intId As Integer

        ' Nothing is removed unless the user answers Yes.
        If Not MsgBoxResult.Yes = MsgBox("Are you sure you wish to proceed with deleting the selected item?", MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo, SETTINGS.MsgCaption) Then
            Exit Sub
        End If

        item = ActionsList.SelectedItems(0)

        If Not item Is Nothing Then
            'load into a list view to add
            intIndex = item.Index
            ' The row is removed at once for feedback. RefreshActions then reloads the whole list
            ' from the database.
            intId = Val(item.Tag)
            ActionsList.Items.Remove(item)
        End If

        ' A zero tag means the row has no stored id, so there is nothing to delete in the
        ' database.
        If Not intId = 0 Then

            SaveActions(UpdateAction.Delete, intId)
            RefreshActions()

        End If

        If Not ActionsList.Items.Count = 0 Then
            ' This reselects the nearest remaining row. For example, deleting index 4 of 5 rows
            ' leaves indexes 0 to 3, so index 3 is selected.
            If intIndex > ActionsList.Items.Count - 1 Then
                ActionsList.Items(ActionsList.Items.Count - 1).Selected = True
            Else
                ActionsList.Items(intIndex).Selected = True
            End If
            ' Selecting in code does not load the fields, so the click handler is called directly
            ' to fill them.
            lvwActionsListClick(ActionsList, New System.EventArgs)
            ActionsList.Focus()
        End If

        Exit Sub

    End Sub

    Private Sub UpdateTaskStatus(ByVal intActionId As Integer, ByVal intStatus As Integer, ByVal strDetails As String)

        Dim strSQL As String

        ' Single quotes in the details are doubled to keep the SQL string literal intact; the two
        ' integers go in through ToString. Every task row whose tskChildTableItemId equals the
        ' action id is updated.
        strSQL = "update tskTaskList set tskTaskCompleted=" & intStatus.ToString & ", tskTaskDetails='" & strDetails.Replace("'", "''") & _
                 "' where tskChildTableItemId=" & intActionId.ToString

        EXECUTE_SQL_STRING.Invoke(strSQL)

    End Sub

    '***************************************************************************
    ' Sub:         btnActionUpdateClick
    ' Parameters:  Sender, Event
    ' Outputs:     None
    ' Processing:  Updates or adds an action from the fields in the controls. 
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '* 08/08/2004      / Updated to use new component list object
    '* 08/08/2004      / Removed material duplicated within "SaveComponents"
    '***************************************************************************

    Private Sub btnActionUpdateClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim blnNew As Boolean
        Dim item As ListViewItem
        Dim strActionCode As String
        Dim intStatus As Integer
        Dim intResult As Integer
        Dim strDescription As String

        intResult = 0

        blnNew = False

        ' Both a description and a code are required before anything is saved.
        If ActionDescription.Text = "" Then
            MsgBox("Please enter details for the action.", MsgBoxStyle.Information, SETTINGS.MsgCaption)
            ActionDescription.Focus()
            Exit Sub
        End If

        If ActionCode.Text = "" Then
            MsgBox("Please enter a code for the action.", MsgBoxStyle.Information, SETTINGS.MsgCaption)
            ActionCode.Focus()
            Exit Sub
        End If

        ' "NEW" is set by btnActionNewClick and marks an action with no stored id yet.
        If ActionCode.Tag = "NEW" Then
            'code id will be generated when meeting is inserted into db
            'could assume since we have fields with data we are adding
            'rather than updating, so we don't need this var!
            'however for addition currently top grid form method
            'used (vs left grid form). With left grid form method for 
            'editing, id will be acquired from left grid.
            blnNew = True
        Else
            strActionCode = ActionCode.Tag
            ' The task list receives the status combo's list position (SelectedIndex), not its
            ' SelectedValue, so reordering the combo items changes what is written to
            ' tskTaskCompleted.
            intStatus = ActionStatus.SelectedIndex
        End If

        If blnNew Then
            SaveActions(UpdateAction.Add)
        Else
            ' Only existing actions have their task row synchronised; a new action gets no task
            ' update here.
            SaveActions(UpdateAction.Update, Val(strActionCode))
            ' The result looks like "Ref: A12 (<level name>): " followed by whatever
            ' FORMAT_SINGLE_LINE_DISPLAY returns for the description.
            strDescription = "Ref: " & ActionCode.Text & " (" & SequenceLevelName.Text & "): " & FORMAT_SINGLE_LINE_DISPLAY.Invoke(ActionDescription.Text)
            UpdateTaskStatus(Val(strActionCode), intStatus, strDescription)
        End If

        RefreshActions()

        If blnNew Then
            'if blnNew then update will set list item tag with new id
            'to achieve this we need to find the highest item tag in
            'the list and make it active/visible

            For Each item In ActionsList.Items
                ' The newly inserted action is taken to be the one with the highest numeric tag.
                ' For example, with tags 3, 7 and 12 the item tagged 12 is selected, so this
                ' relies on new ids being larger than existing ones.
                If Val(item.Tag) > intResult Then
                    intResult = Val(item.Tag)
                End If
            Next

            For Each item In ActionsList.Items
                If Val(item.Tag) = intResult Then
                    item.Selected = True
                    item.EnsureVisible()
                    lvwActionsListClick(ActionsList, New System.EventArgs)
                    ActionsList.Focus()
                    Exit For
                End If
            Next
        Else
            'find and select the item just updated in the list view
            For Each item In ActionsList.Items
                ' Tags are compared as strings, so the tag must be the same text that was read
                ' into strActionCode.
                If item.Tag = strActionCode Then
                    item.Selected = True
                    item.EnsureVisible()
                    lvwActionsListClick(ActionsList, New System.EventArgs)
                    ActionsList.Focus()
                    Exit For
                End If
            Next
        End If

        ' After a save a row is selected, so removing it becomes possible.
        If Not ActionRemove.Enabled Then ActionRemove.Enabled = True

    End Sub

    '***************************************************************************
    ' Sub:         btnActionNewClick
    ' Parameters:  Sender, Event
    ' Outputs:     Nothing
    ' Processing:  Initialises the controls for inputting a new action from scratch.
    '              The action is attached to the currently selected meeting.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '* 05/09/2007      / Updated names of controls & some data typing issues
    '***************************************************************************

    Private Sub btnActionNewClick(ByVal sender As Object, ByVal e As System.EventArgs)

        'if the meeting sequence is still new and unsaved then don't create this action
        If SequenceId.Tag = "NEW" Then
            ' Actions need a stored sequence id, which a sequence still tagged "NEW" does not yet
            ' have.
            MsgBox("Please save the new meeting sequence before adding actions.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            Exit Sub
        End If

        'if no saved meeting is selected then don't create this action
        If MeetingCode.Tag = "NEW" Or Val(MeetingCode.Tag) = 0 Then
            ' Actions are attached to a stored meeting, so a meeting id of 0 or "NEW" is rejected.
            MsgBox("Please select a meeting before creating this action.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            Exit Sub
        End If

        ' This must come before the tag is set to "NEW", because ClearActionsFields resets
        ' ActionCode.Tag to "".
        ClearActionsFields()

        ActionCode.Tag = "NEW"

        'if item new then connect object to current meeting
        ActionMeetingCode.Text = MeetingCode.Text
        ' The tag holds the meeting id that SaveActions reads through Val(ActionMeetingCode.Tag).
        ActionMeetingCode.Tag = MeetingCode.Tag

        'default to the meeting date
        ActionCreated.Value = MeetingDate.Value

        'default action status to open
        ActionStatus.SelectedValue = "O"

        ActionUpdate.Enabled = True
        ActionDetails.Enabled = True

        ' Marks the form as holding unsaved action data.
        mbActionsModified = True

    End Sub

    Private Function PopulateAttendees() As Boolean

        Dim dsData As New DataSet
        Dim mtgData As New DataTable

        Dim strSQL As String = "SELECT mntPersonSurname + ', ' + mntPersonForenames AS mtgAttendeeDisplayName, " &
                                        "mtgAttendeeAttended, mtgAttendeeApologyReceived, mtgAttendeeAbsent, mtgAttendeeCopy, " &
                                        "mtgMeetingId, mtgAttendeeId  FROM mtgMeetingAttendee m LEFT JOIN mntPersonnel p ON " &
                                        "m.mtgAttendeeId = p.mntPersonId WHERE mtgMeetingId = " & mintCurrentMeetingId & " ORDER BY " &
                                        "mntPersonSurname, mntPersonForenames"

        GET_DATA_SET.Invoke(dsData, strSQL, SelectionType.None)

        ' When the query returns no table, an empty one is used so the grid still binds. Both
        ' branches give the table the same name.
        If dsData.Tables.Count > 0 Then
            mtgData = dsData.Tables(0)
            mtgData.TableName = "dtData"
        Else
            mtgData = New DataTable
            mtgData.TableName = "dtData"
        End If

        With MeetingAttendees
            ' The grid is unbound first so the new table replaces the old binding rather than
            ' mixing with it.
            .DataSource = Nothing
            'disable add/delete by dataview
            mtgData.DefaultView.AllowDelete = False
            mtgData.DefaultView.AllowNew = False
            .DataSource = mtgData
            .Enabled = True
        End With

        'for some reason data grid widths do not resize unless width reduced then returned to proper width
        With MeetingAttendees.TableStyles.Item(0).GridColumnStyles.Item(0)
            .Width = .Width - 10
            .Width = .Width + 10
        End With

        MinutesAttendees.Enabled = True
        MinutesAttendeesAdd.Enabled = True
        MinutesAttendeesRemove.Enabled = True
        ' The meeting cost depends on the attendee list, so it is recalculated after the list is
        ' loaded.
        CalculateMeetingCost()

    End Function

    Private Sub PopulateDocumentsList()

        On Error GoTo ErrorHandler

        Dim objDocument As Document
        Dim item As ListViewItem
        Dim strOwner As String
        Dim strOwnerRef As String
        Dim strMimeType As String

        DocumentsList.Items.Clear()

        ' The sequence holds documents for all its meetings; only those for the current meeting
        ' are listed.
        For Each objDocument In Me.MeetingSequence.Documents
            With objDocument
                If .MeetingId = mintCurrentMeetingId Then

                    'determine mime type from document extension
                    strMimeType = GET_DOCUMENT_EXTENSION.Invoke(.DocumentName)

                    'populate documents list
                    item = Nothing
                    item = New ListViewItem(.DocumentName)
                    item.Tag = .DocumentId.ToString

                    item.SubItems.Add(strMimeType)

                    strOwner = .DocumentAuthor
                    strOwnerRef = ""
                    ' An empty author leaves the owner blank. Otherwise the author is read as a
                    ' personnel id and turned into display text.
                    If Not strOwner = "" Then
                        strOwnerRef = GET_REFERENCE_TEXT.Invoke(Val(strOwner), "mntPersonnel", False, 0)
                    End If

                    item.SubItems.Add(strOwnerRef)

                    item.SubItems.Add(.DocumentVersion.ToString)
                    item.SubItems.Add(FORMAT_DATE.Invoke(.DocumentDate, 0))
                    item.SubItems.Add(FORMAT_DATE.Invoke(.DocumentDateAdded, 0))

                    item.SubItems.Add(.DocumentDesc)
                    ' The sub-item order must match the list's column order: name, type, owner,
                    ' version, date, date added, description, path.
                    item.SubItems.Add(.DocumentPath)


                    DocumentsList.Items.Add(item)

                End If
            End With

        Next

        ' This only disables the details button; enabling it is left to other code.
        If DocumentsList.Items.Count = 0 Then
            DocumentsDetails.Enabled = False
        End If

        Exit Sub

' Errors are passed to ExceptionHandler and the list may stay partly filled.
ErrorHandler:
        Call ExceptionHandler()

    End Sub

    '***************************************************************************
    ' Sub:         lvwMinutesListClick
    ' Parameters:  Sender, Event
    ' Outputs:     Nothing
    ' Processing:  Responds to clicks on the list view by populating the controls
    '              to match the attributes of the selected item in the meetings list.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '* 22/12/2006      / Update datatypes to ensure compatibility
    '* 26/08/2009      / Explicitly compare properties under control
    '* 11/01/2010      / Minutes: Modify the display of 'Expcted start'
    '                     and 'Expacted finish' to remove the seconds
    '* Mar10           / Minor change to track decimalisation in Rectification SR
    '* Apr10           / Ensure actual start and end times are populated
    '***************************************************************************

    Private Sub lvwMinutesListClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim objMeeting As Minute
        Dim item As ListViewItem

        On Error GoTo ErrorHandler

        'exit if there are no items in the meetings list
        If MinutesList.SelectedItems.Count = 0 Then Exit Sub

        'make temporary pointer to first item in selected items list
        item = MinutesList.SelectedItems(0)

        'get the object from the collection that matches the selected list item
        For Each objMeeting In Me.MeetingSequence.Minutes
            ' There is no Exit For, so the whole collection is scanned and every matching meeting
            ' is loaded.
            If objMeeting.MeetingId = Val(item.Tag) Then
                'map the object's attributes to the form controls
                With objMeeting
                    MeetingCode.Text = .MeetingCode.ToString
                    MeetingCode.Tag = .MeetingId.ToString
                    MeetingNotes.Text = .MeetingNotes.ToString
                    MeetingNotes.Enabled = True
                    ' This must be set before PopulateAttendees, PopulateActionsList and
                    ' PopulateDocumentsList run below, because those filter or query on
                    ' mintCurrentMeetingId.
                    mintCurrentMeetingId = .MeetingId
                    MeetingActualLocation.Text = .MeetingActualVenue.ToString
                    MeetingDate.Text = FORMAT_DATE.Invoke(.MeetingDate, 0)
                    MeetingExpectedStart.Value = .MeetingExpectedStart
                    MeetingExpectedEnd.Value = .MeetingExpectedEnd
                    ' Date.MinValue means no actual time was recorded; SaveMinutes writes that
                    ' same value when the picker is unchecked.
                    If Not .MeetingActualStart = Date.MinValue Then
                        MeetingActualStart.Value = .MeetingActualStart
                        MeetingActualStart.Checked = True
                    Else
                        'set actual start to default display time and then uncheck
                        MeetingActualStart.Value = CDate(FORMAT_DATE.Invoke(Now, FORMAT_DATE_CONSTANTS.strDTMaskTimeDisplay))
                        ' The picker shows the current time but ends unchecked, meaning no actual
                        ' start.
                        MeetingActualStart.Checked = True
                        MeetingActualStart.Checked = False
                    End If
                    If Not .MeetingActualEnd = Date.MinValue Then
                        MeetingActualEnd.Value = .MeetingActualEnd
                        MeetingActualEnd.Checked = True
                    Else
                        'set actual end to default display time and then uncheck
                        MeetingActualEnd.Value = CDate(FORMAT_DATE.Invoke(Now, FORMAT_DATE_CONSTANTS.strDTMaskTimeDisplay))
                        ' Same as the start time: it shows the current time and ends unchecked.
                        MeetingActualEnd.Checked = True
                        MeetingActualEnd.Checked = False
                    End If
                    MeetingMinutesCreatedBy.SelectedValue = .MeetingMinutesCreatedBy.ToString
                End With

                PopulateAttendees()
                PopulateActionsList()
                PopulateDocumentsList()

            End If
        Next objMeeting

        'default add buttons to on if not read only
        If Not GET_READ_ONLY.Invoke() Then
            MinutesNew.Enabled = True
            MinutesRemove.Enabled = True
            MinutesDetails.Enabled = True
        End If

        ' Loading the controls is not a user edit, so the modified flag is cleared.
        mbMinutesModified = False

        Exit Sub

' Errors are reported to the user, and the controls may be left partly filled.
ErrorHandler:
        Call ExceptionHandler()

    End Sub

    '***************************************************************************
    ' Sub:         lvwMinutesListColumnClick
    ' Parameters:  Sender, Event
    ' Outputs:     None
    ' Processing:  Handles column clicks in the list view by sorting. 
    '              Note that COLUMN_CLICK updates the column header imagelist as a side-effect.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Merged COLUMN_CLICK method into class
    '***************************************************************************

    Private Sub lvwMinutesListColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)

        Dim blnDateSort As Boolean

        Dim intSpecialSort As Integer = 0

        ' Only column 1 sorts as a date.
        If e.Column = 1 Then blnDateSort = True

        COLUMN_CLICK.Invoke(MinutesList, e.Column, blnDateSort, intSpecialSort)

    End Sub

    '***************************************************************************
    ' Function:    ClearMinutesFields
    ' Parameters:  None
    ' Outputs:     None
    ' Processing:  Clears the minutes controls ready for use. (ie defaults them).
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '* 13/02/2008      / Unify system currency symbol
    '* 21/05/2009      / Fix deafaulting of minutes date
    '* 01/04/2009      / Fix deafaulting of minutes times
    '* 20/08/2009      / Make cosmetic changes
    '***************************************************************************

    Public Sub ClearMinutesFields()

        'clear text fields and restore default tags
        MeetingCode.Text = ""
        MeetingCode.Tag = ""
        MeetingActualLocation.Text = ""
        MeetingNotes.Text = ""

        MeetingMinutesCreatedBy.SelectedValue = 0

        'default dates to today
        MeetingDate.Value = Now
        'default times to the current time
        MeetingExpectedStart.Value = CDate(FORMAT_DATE.Invoke(Now, FORMAT_DATE_CONSTANTS.strDTMaskTimeDisplay))
        MeetingExpectedEnd.Value = CDate(FORMAT_DATE.Invoke(Now, FORMAT_DATE_CONSTANTS.strDTMaskTimeDisplay))

        MeetingActualStart.Value = CDate(FORMAT_DATE.Invoke(Now, FORMAT_DATE_CONSTANTS.strDTMaskTimeDisplay))
        MeetingActualStart.Checked = True
        ' The picker ends unchecked, so SaveMinutes stores Date.MinValue unless the user ticks it.
        MeetingActualStart.Checked = False

        MeetingActualEnd.Value = CDate(FORMAT_DATE.Invoke(Now, FORMAT_DATE_CONSTANTS.strDTMaskTimeDisplay))
        MeetingActualEnd.Checked = True
        MeetingActualEnd.Checked = False

        ' The cost starts at zero in the configured currency, for example the symbol followed by
        ' "0.00".
        MeetingCost.Text = mstrCurrencySymbol & "0.00"

        MinutesAttendees.SelectedValue = 0
        MeetingAttendees.DataSource = Nothing

        'default add buttons to on
        MinutesNew.Enabled = Not GET_READ_ONLY.Invoke()

        MinutesRemove.Enabled = False
        MinutesDetails.Enabled = False
        MeetingAttendees.Enabled = False

        mbMinutesModified = False

    End Sub

    Public Sub ClearMinutes()

        MinutesList.Items.Clear()

    End Sub

    '***************************************************************************
    ' Sub:         lvwMinutesListSelectedIndexChanged
    ' Parameters:  Sender, Event
    ' Outputs:     None
    ' Processing:  Handles changes in the selection of items in the list view.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '* 19/10/2004      / Fixed clear logic to popula fields, clear actions & attendees
    '* 19/05/2009      / Fix clearing of actions & documents
    '***************************************************************************

    Private Sub lvwMinutesListSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' A selection change in a ListView first fires this event with nothing selected, then
        ' fires again for the new item, so the fields are cleared only in the empty state. The
        ' click handler then repopulates them.
        If MinutesList.SelectedItems.Count = 0 Then
            ClearAttendees()
            ClearMinutesFields()
            ClearActionsFields()
            ClearActions()
            ClearDocumentsFields()
            ClearDocuments()
        End If

    End Sub

    Private Sub ClearAttendees()

        'disable attendee controls
        MinutesAttendees.Enabled = False
        MinutesAttendeesAdd.Enabled = False
        MinutesAttendeesRemove.Enabled = False

    End Sub

    Public Sub ClearActions()

        ActionsList.Items.Clear()

    End Sub

    Public Sub ClearDocuments()

        DocumentsList.Items.Clear()

    End Sub

    '***************************************************************************
    ' Sub:         SaveMinutes
    ' Parameters:  Operation
    ' Outputs:     Boolean
    ' Processing:  Updates object details in database.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '* 08/08/2004      / Updated to use new component list object
    '* 08/08/2004      / Removed material duplicated within "SaveComponents"
    '* 21/05/2009      / Fix handling of deafaulted dates
    '* 01/04/2009      / Fix handling of deafaulted times
    '***************************************************************************

    Public Function SaveMinutes(ByVal Operation As UpdateAction, Optional ByVal intItemId As Integer = 0) As Boolean

        On Error GoTo ErrorHandler

        Dim blnFound As Boolean
        Dim objMeeting As Minute

        'if new form is unsaved, ie no key then exit
        If SequenceId.Text = "NEW" Then Exit Function

        'if something nasty has happend exit
        If mintCurrentSequenceId = 0 Or (mintCurrentSequenceId <> Val(SequenceId.Text)) Then
            ' Same identity check as in SaveActions. It refuses to save when no sequence is loaded
            ' or the displayed id differs from the loaded one.
            MsgBox("An error has occurred in updating this item - identity mismatch.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            Exit Function
        End If

        'search for object in object collection
        'not a very effective way of doing it but will work for now
        'would probably be better to have an index/collection matching
        'the order of the grid so that at any one time we would only
        'need to drag the object belonging to the selected grid

        If Operation = UpdateAction.Delete Then
            ' A delete only sets the MeetingDeleted flag, and MinutesUpdate performs it. Every
            ' meeting with this id is flagged.
            For Each objMeeting In Me.MeetingSequence.Minutes
                With objMeeting
                    If intItemId = .MeetingId Then
                        .MeetingDeleted = True
                        blnFound = True
                    End If
                End With
            Next
        Else
            If Operation = UpdateAction.Add Then
                objMeeting = New Minute
                blnFound = True
            Else 'if it's an update then retrieve the object
                'get the object from the collection that matches the selected list item
                For Each objMeeting In Me.MeetingSequence.Minutes
                    If objMeeting.MeetingId = intItemId Then
                        blnFound = True
                        Exit For
                    End If
                Next
            End If

            If blnFound Then
                With objMeeting
                    .MeetingSequenceId = mintCurrentSequenceId
                    .MeetingNotes = MeetingNotes.Text
                    .MeetingCode = MeetingCode.Text
                    .MeetingActualVenue = MeetingActualLocation.Text
                    .MeetingMinutesCreatedBy = MeetingMinutesCreatedBy.SelectedValue

                    .MeetingDate = MeetingDate.Text

                    'merge the entered date with the time field here
                    .MeetingExpectedStart = CDate(MeetingDate.Text & " " & MeetingExpectedStart.Text)
                    ' The date text and time text are joined, for example "<date> 14:30", and
                    ' parsed by CDate using the current culture, so both controls must hold text
                    ' that culture can read.
                    .MeetingExpectedEnd = CDate(MeetingDate.Text & " " & MeetingExpectedEnd.Text)

                    .MeetingActualStart = IIf(MeetingActualStart.Checked, CDate(MeetingDate.Text & " " & MeetingActualStart.Text), Date.MinValue)
                    ' An unchecked actual time is stored as Date.MinValue, which
                    ' lvwMinutesListClick shows as an unchecked picker.
                    .MeetingActualEnd = IIf(MeetingActualEnd.Checked, CDate(MeetingDate.Text & " " & MeetingActualEnd.Text), Date.MinValue)

                    .MeetingModifiedBy = GET_USER.Invoke.UserID
                    .MeetingModified = True

                    If Operation = UpdateAction.Add Then
                        .MeetingAdded = True
                        ' The new meeting joins the collection only after all its fields are set,
                        ' with MeetingAdded marking it for insert.
                        MeetingSequence.Minutes.Add(objMeeting)
                    End If
                End With
            End If
        End If

        If blnFound Then
            If Me.MeetingSequence.MinutesUpdate() Then
                SaveMinutes = True
            Else
                MsgBox("Could not update meeting minutes details.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
            End If
        End If

        ' The flag is reset even when nothing was found or MinutesUpdate failed.
        mbMinutesModified = False

        Exit Function

ErrorHandler:
        SaveMinutes = False
        Call ExceptionHandler()
        MsgBox("An error has occurred during database update.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
        Exit Function

    End Function

    '***************************************************************************
    ' Sub:         RefreshMinutes
    ' Parameters:  Outcome opt
    ' Outputs:     None
    ' Processing:  Refreshes meeting minutes from database as appropriate, and 
    '              clears the fields ready for use. Runs without error trap as  
    '              assumes handled by calling parent.
    '***************************************************************************
    '******************* Main Change History ***********************************
    '***************************************************************************
    '* Date            / Change
    '* XX/XX/XXXX      / Part of legacy code
    '***************************************************************************

    Private Function RefreshMinutes() As Boolean

        ' The fields are cleared before reloading so no stale selection remains.
        ClearMinutesFields()

        Me.MeetingSequence.RetrieveMinutes(mintCurrentSequenceId)

        'repopulate the meeting minutes list
        PopulateMinutesList()

    End Function


End Class
