' Wires this control's UI events and fills its meeting-sequence views: the minutes list, the
' actions list, the attendees grid and the action-updates grid. PopulateMeetingSequence loads a
' MeetingSequence object for the current sequence id, copies an existing record onto the form,
' then calls PopulateMinutesList and PopulateActionsList. Those two build list rows from the
' object's Minutes and Actions collections and tag each row with its record id. Clicking an action
' looks that id up again to fill the detail fields and reload its updates from the database.
' Attendee edits, made by hand or imported from an Outlook calendar appointment, rewrite the
' DataTable behind MeetingAttendees and set the shared mbMinutesModified flag.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Configuration
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class MinITTabControl
	Inherits UserControl
	
	''' <summary>
	''' Each call attaches every handler again, so a second call makes each handler run twice per
	''' event. Several controls share one handler, and each time picker gets three handlers, for
	''' Validating, Validated and ValueChanged.
	''' </summary>
	Private Sub HookEvents()
		' Sets up all the event handlers for this control
		AddHandler SequenceDay.SelectedIndexChanged, AddressOf cboSequenceDayChanged
		AddHandler MeetingAttendees.CurrentCellChanged, AddressOf AttendeesCurrentCellChanged
		AddHandler MeetingAttendees.Click, AddressOf AttendeesClick
		AddHandler ActionUpdates.CurrentCellChanged, AddressOf ActionUpdatesCurrentCellChanged
		AddHandler CheckOutlook.Click, AddressOf btnCheckOutlookClick
		AddHandler MinutesAttendeesAdd.Click, AddressOf btnMinutesAttendeesAddClick
		AddHandler MinutesAttendeesRemove.Click, AddressOf btnMinutesAttendeesRemoveClick
		AddHandler ActionsList.Click, AddressOf lvwActionsListClick
		AddHandler ActionsList.ColumnClick, AddressOf lvwActionsListColumnClick
		AddHandler ActionsList.SelectedIndexChanged, AddressOf lvwActionsListSelectedIndexChanged
		AddHandler ActionRemove.Click, AddressOf btnActionRemoveClick
		AddHandler ActionUpdate.Click, AddressOf btnActionUpdateClick
		AddHandler ActionNew.Click, AddressOf btnActionNewClick
		AddHandler MinutesList.Click, AddressOf lvwMinutesListClick
		AddHandler MinutesList.ColumnClick, AddressOf lvwMinutesListColumnClick
		AddHandler MinutesList.SelectedIndexChanged, AddressOf lvwMinutesListSelectedIndexChanged
		AddHandler MinutesRemove.Click, AddressOf btnMinutesRemoveClick
		AddHandler MinutesNew.Click, AddressOf btnMinutesNewClick
		AddHandler AssignActionTask.Click, AddressOf btnAssignActionTaskClick
		AddHandler DocumentsList.Click, AddressOf lvwDocumentsClick
		AddHandler DocumentsRemove.Click, AddressOf btnDocumentsRemoveClick
		AddHandler DocumentsUpdate.Click, AddressOf btnDocumentsUpdateClick
		AddHandler DocumentsNew.Click, AddressOf btnDocumentsNewClick
		AddHandler FindDocument.Click, AddressOf btnFindDocumentClick
		AddHandler DocumentsList.ColumnClick, AddressOf lvwDocumentsColumnClick
		AddHandler DocumentsList.SelectedIndexChanged, AddressOf lvwDocumentsSelectedIndexChanged
		AddHandler DocumentsList.DoubleClick, AddressOf lvwDocumentsDoubleClick
		AddHandler TabControl.SelectedIndexChanged, AddressOf tabMinutesActionsTabChanged
		AddHandler GenerateMinutesDocument.Click, AddressOf btnGenerateMinutesDocumentClick
		AddHandler DistributeMinutes.Click, AddressOf btnDistributeMinutesClick
		AddHandler SequenceDefaultLocation.TextChanged, AddressOf ModifiedSequenceTextFields
		AddHandler SequenceTitle.TextChanged, AddressOf ModifiedSequenceTextFields
		AddHandler SequencePurpose.TextChanged, AddressOf ModifiedSequenceTextFields
		AddHandler SequenceInitialDate.ValueChanged, AddressOf ModifiedSequenceDates
		AddHandler SequenceFrequency.SelectedIndexChanged, AddressOf ModifiedSequenceCombos
		' SelectionChangeCommitted is raised only by a user's choice, not when SelectedValue is
		' set in code, so PopulateMeetingSequence calls cboSequenceDayChanged itself after
		' loading.
		AddHandler SequenceFrequency.SelectionChangeCommitted, AddressOf cboSequenceDayChanged
		AddHandler SequenceWeekDay.SelectionChangeCommitted, AddressOf ModifiedSequenceCombos
		AddHandler MeetingCode.TextChanged, AddressOf ModifiedMeetingTextFields
		AddHandler MeetingActualLocation.TextChanged, AddressOf ModifiedMeetingTextFields
		AddHandler MeetingMinutesCreatedBy.SelectedIndexChanged, AddressOf ModifiedMeetingCombos
		AddHandler MeetingDate.ValueChanged, AddressOf ModifiedMeetingDates
		' For each of the four time pickers, Windows Forms raises Validating before Validated when
		' focus leaves, and ValueChanged on every edit.
		AddHandler MeetingExpectedStart.Validated, AddressOf MeetingTimesValidation
		AddHandler MeetingExpectedStart.Validating, AddressOf MeetingTimesValidating
		AddHandler MeetingExpectedStart.ValueChanged, AddressOf ModifiedMeetingDates
		AddHandler MeetingExpectedEnd.Validated, AddressOf MeetingTimesValidation
		AddHandler MeetingExpectedEnd.Validating, AddressOf MeetingTimesValidating
		AddHandler MeetingExpectedEnd.ValueChanged, AddressOf ModifiedMeetingDates
		AddHandler MeetingActualStart.Validated, AddressOf MeetingTimesValidation
		AddHandler MeetingActualStart.Validating, AddressOf MeetingTimesValidating
		AddHandler MeetingActualStart.ValueChanged, AddressOf ModifiedMeetingDates
		AddHandler MeetingActualEnd.Validated, AddressOf MeetingTimesValidation
		AddHandler MeetingActualEnd.Validating, AddressOf MeetingTimesValidating
		AddHandler MeetingActualEnd.ValueChanged, AddressOf ModifiedMeetingDates
		AddHandler MeetingNotes.TextChanged, AddressOf ModifiedMeetingTextFields
	End Sub

	''' <summary>
	''' Rebuilds the list from MeetingSequence.Minutes, then reselects a row by its position rather
	''' than by meeting id. It then forces a click so the details panel follows the selection.
	''' </summary>
	Private Function PopulateMinutesList() As Boolean
		' Populates the Meetings/Minutes list view on the WelleRio Form
		On Error GoTo ErrLabel
		' The position defaults to 0 when nothing is selected, so the first row is picked after
		' the rebuild. If the third row (index 2) was selected, index 2 is selected again,
		' whichever meeting now sits there.
		Dim intListItemsCount As Integer = 0
		If Me.MinutesList.SelectedIndices.Count > 0 Then
			intListItemsCount = Me.MinutesList.SelectedIndices.Item(0)
		End If
		Dim objMinutesListItem As ListViewItem
		MinutesList.Items.Clear()
		Dim objMinutes As Minute
		Dim strFormattedDate As String
		Dim strPreparer As String
		For Each objMinutes In Me.MeetingSequence.Minutes
			With objMinutes
				' The creator id is turned into display text through the mntPersonnel reference
				' lookup before it goes into the row.
				strPreparer = GET_REFERENCE_TEXT(.MeetingMinutesCreatedBy.ToString(), "mntPersonnel", False, 0)
				objMinutesListItem = Nothing
				objMinutesListItem = New ListViewItem(.MeetingCode)
				' The row Tag holds the meeting id as a string, and GetMeetingCode matches rows on
				' this Tag.
				objMinutesListItem.Tag = .MeetingId.ToString()
				strFormattedDate = FORMAT_DATE(.MeetingDate, 0)
				objMinutesListItem.SubItems.Add(strFormattedDate)
				objMinutesListItem.SubItems.Add(strPreparer)
				objMinutesListItem.SubItems.Add(.MeetingActualVenue.ToString())
				Me.MinutesList.Items.Add(objMinutesListItem)
			End With
		Next
		' With no rows, the details panel is disabled and no click is forced, so no stale meeting
		' stays editable.
		If Me.MinutesList.Items.Count = 0 Then
			Me.MinutesDetails.Enabled = False
		Else
			Me.MinutesList.SelectedIndices.Add(intListItemsCount)
			ForceMinutesListClick()
		End If
		Exit Function
ErrLabel:
		ExceptionHandler()
	End Function

	''' <summary>
	''' Rebuilds the actions list from MeetingSequence.Actions, filtered by the meeting currently
	''' shown in MeetingCode.Tag.
	''' </summary>
	Private Function PopulateActionsList() As Boolean
		' Populates the Actions list view on the WelleRio Form
		On Error GoTo ErrLabel
		Dim objAction As MinutesAction
		Dim objActionsListItem As ListViewItem
		Dim blnIncludeInList As Boolean
		Dim strFormattedDate As String
		Dim strActionStatus As String = ""
		Dim strActionOwner As String = ""
		ActionsList.Items.Clear()
		For Each objAction In Me.MeetingSequence.Actions
			With objAction
				' Determines whether to include the item in the list by comparing the meeting with the one currently selected
				' and then comparing the action status i.e. whether completed or in_progress or cancelled - see below
				blnIncludeInList = False
				strActionStatus = .ActionStatus.ToString()
				' Val returns 0 for an empty or non-numeric Tag, so with no meeting loaded every
				' action is listed. Otherwise an action is kept if it belongs to that meeting or
				' its status code is anything but C. For example, with meeting 12 loaded, a status
				' C action from meeting 9 is hidden, while a status C action from meeting 12 is
				' shown.
				If Val(MeetingCode.Tag) = 0 Then
					blnIncludeInList = True
				Else
					If .MeetingId = Val(MeetingCode.Tag) Then
						blnIncludeInList = True
					End If
					' Decide here what status of actions to show to user.
					' Currently hides the completed actions unless their meeting is being viewed.
					If strActionStatus <> "C" Then
						blnIncludeInList = True
					End If
				End If
				If blnIncludeInList Then
					' The status is turned into display text only after the filter, because the
					' filter compares the raw code.
					strActionStatus = GET_REFERENCE_TEXT(strActionStatus, "mntMinutesStatus", False, 0)
					strActionOwner = GET_REFERENCE_TEXT(.ActionOwner.ToString(), "mntPersonnel", False, 0)
					objActionsListItem = Nothing
					objActionsListItem = New ListViewItem(.ActionCode)
					objActionsListItem.Tag = .ActionId.ToString()
					objActionsListItem.SubItems.Add(FORMAT_SINGLE_LINE_DISPLAY(.ActionDetails))
					objActionsListItem.SubItems.Add(strActionOwner)
					objActionsListItem.SubItems.Add(FORMAT_DATE(.ActionDate, 0))
					objActionsListItem.SubItems.Add(FORMAT_DATE(.ActionTargetDate, 0))
					objActionsListItem.SubItems.Add(FORMAT_DATE(.ActionActualDate, 0))
					objActionsListItem.SubItems.Add(strActionStatus)
					' The last column holds the action's meeting id, so rows from other meetings
					' can be told apart.
					objActionsListItem.SubItems.Add(.MeetingId.ToString())
					ActionsList.Items.Add(objActionsListItem)
				End If
			End With
		Next
		' ActionDetails is only ever disabled here; lvwActionsListClick enables it again when an
		' action is picked and the form is not read-only.
		If ActionsList.Items.Count = 0 Then
			Me.ActionDetails.Enabled = False
		End If
		Exit Function
ErrLabel:
		ExceptionHandler()
	End Function

	''' <summary>
	''' Returns True when a sequence was loaded or a new one was set up. It returns False when a
	''' non-zero id finds no record or any step raises an error.
	''' </summary>
	Public Function PopulateMeetingSequence() As Boolean
		' Loads the basic Meeting Sequence details onto the form
		On Error GoTo ErrLabel
		Cursor.Current = Cursors.WaitCursor
		Dim strLevelDescription As String
		Me.MeetingSequence = Nothing
		Me.MeetingSequence = New MeetingSequence
		If Not Me.MeetingSequence.Retrieve(mintCurrentSequenceId, True) Then
			' No record found: only id 0 is a new sequence; any other id returns False.
			If mintCurrentSequenceId <> 0 Then GoTo ErrLabel
			SequenceId.Text = mintCurrentSequenceId.ToString()
			' The Tag tells a new sequence ("NEW") apart from a stored one (empty).
			SequenceId.Tag = "NEW"
			SelectionId.Text = mintCurrentSelectionID.ToString()
			SequenceLevelName.Text = mstrCurrentSelectionName
			With Me.MeetingSequence
				.MeetingLevel = mstrCurrentSelectionType
				.MeetingLevelId = mintCurrentSelectionID
			End With
			PopulateMeetingSequence = True
			SequenceTitle.Focus()
			Exit Function
		Else
			' move data from the meeting sequence object to the form
			With MeetingSequence
				SequenceId.Text = mintCurrentSequenceId.ToString()
				SequenceId.Tag = ""
				SelectionId.Text = mintCurrentSelectionID.ToString()
				SequenceLevelName.Text = mstrCurrentSelectionName
				SequenceTitle.Text = .MeetingTitle
				SequencePurpose.Text = .MeetingPurpose
				SequenceDefaultLocation.Text = .MeetingDefaultVenue
				' #12:00:00 AM# is the default Date value, meaning no initial date was stored, and
				' the picker then keeps its current value.
				If .MeetingInitialDate <> #12:00:00 AM# Then
					SequenceInitialDate.Value = .MeetingInitialDate
				End If
				SequenceDay.SelectedValue = .MeetingDay.ToString
				SequenceWeekDay.SelectedValue = .MeetingDay.ToString
				SequenceFrequency.SelectedValue = .MeetingFrequency
				SequenceDateText.Text = .MeetingDateDesc
				' Called directly because setting SelectedValue above does not raise
				' SelectionChangeCommitted.
				cboSequenceDayChanged(SequenceFrequency, New System.EventArgs())
				SequenceTitle.Focus()
				' SPG and PRG both map to Programme. Any other code leaves the description unset,
				' so the level label shows blank text.
				Select Case .MeetingLevel.ToString()
					Case "ORG"
						strLevelDescription = "Organisation"
					Case "SPG", "PRG"
						strLevelDescription = "Programme"
					Case "PRJ"
						strLevelDescription = "Project"
					Case "SPJ"
						strLevelDescription = "Sub-Project"
					Case "INI"
						strLevelDescription = "Initiative"
				End Select
				LevelType.Text = strLevelDescription
			End With
			' Reset Minutes and Meeting Details fields
			DocumentsList.Items.Clear()
			ClearDocumentsFields()
			MeetingNotes.Text = ""
			MeetingNotes.Enabled = False
			' list meetings for the current meeting sequence
			PopulateMinutesList()
			PopulateActionsList()
			' for existing sequences update the tree text in case changed
			If Me.TreeView IsNot Nothing Then
				Me.TreeView.SelectedNode.Text = SequenceTitle.Text
			End If
			PopulateMeetingSequence = True
			' The flags are cleared only after every field assignment above, so change handlers
			' raised while loading do not leave the form marked as modified.
			mbSequenceModified = False
			mbMinutesModified = False
			mbActionsModified = False
		End If
		Cursor.Current = Cursors.Default
		Exit Function
ErrLabel:
		PopulateMeetingSequence = False
		Cursor.Current = Cursors.Default
	End Function

	''' <summary>
	''' Adds up the personnel cost of every row whose column 1 reads "1", looking each person up by
	''' the id in column 6. It then multiplies the total by the meeting length in hours. For
	''' example, costs of 30 and 45 make 75; a 09:00–10:30 meeting lasts 90/60 = 1.5 hours, so the
	''' label shows 112.50 after the currency symbol.
	''' </summary>
	Private Sub CalculateMeetingCost()
		' Calculates the meeting cost from the personnel cost of each attendee and the meeting duration.
		Dim objDataTable As Data.DataTable
		Dim objRow As Data.DataRow
		Dim dcmPersonnelCost As Decimal
		Dim dcmMeetingCost As Decimal = 0
		Dim dcmDuration As Decimal = 1
		Dim dtmStartTime As Date
		Dim dtmEndTime As Date
		objDataTable = MeetingAttendees.DataSource
		' With no bound table the label is left unchanged.
		If objDataTable Is Nothing Then
			Exit Sub
		End If
		For Each objRow In objDataTable.Rows
			If objRow.Item(1).ToString = "1" Then
				dcmPersonnelCost = GET_PERSONNEL_COST(objRow.Item(6).ToString())
				dcmMeetingCost = dcmMeetingCost + dcmPersonnelCost
			End If
		Next

		' Actual times are used only when both actual pickers are checked; otherwise both expected
		' times are used, and the two are never mixed.
		If (Me.MeetingActualStart.Checked = True) And (Me.MeetingActualEnd.Checked = True) Then
			dtmStartTime = CDate(Me.MeetingDate.Text & " " & Me.MeetingActualStart.Text)
			dtmEndTime = CDate(Me.MeetingDate.Text & " " & Me.MeetingActualEnd.Text)
		Else
			dtmStartTime = CDate(Me.MeetingDate.Text & " " & Me.MeetingExpectedStart.Text)
			dtmEndTime = CDate(Me.MeetingDate.Text & " " & Me.MeetingExpectedEnd.Text)
		End If
		' The duration stays at 1 hour unless both combined date-times differ from the default
		' Date value.
		If dtmStartTime <> #12:00:00 AM# And dtmEndTime <> #12:00:00 AM# Then
			dcmDuration = DateDiff(DateInterval.Minute, dtmStartTime, dtmEndTime) / 60
		End If
		mstrCurrencySymbol = GET_CURRENCY_SYMBOL()
		MeetingCost.Text = mstrCurrencySymbol & Format(dcmMeetingCost * dcmDuration, "#,##0.00")
	End Sub

	''' <summary>
	''' Moves the grid cursor past the hidden-id columns. Column 5 sends it to column 0 of the next
	''' row, and column 6 sends it back to column 4 unless the row is 1. Every cell change then
	''' recalculates the cost and marks the minutes as modified. Errors end the handler silently.
	''' </summary>
	Private Sub AttendeesCurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' Ensures that the data grid moves on to the next row and column correctly
		On Error GoTo ErrLabel
		Dim objCurrentCell As DataGridCell = MeetingAttendees.CurrentCell
		If objCurrentCell.ColumnNumber = 5 Then
			objCurrentCell.ColumnNumber = 0
			objCurrentCell.RowNumber = objCurrentCell.RowNumber + 1
			MeetingAttendees.CurrentCell = objCurrentCell
		End If
		If objCurrentCell.ColumnNumber = 6 And objCurrentCell.RowNumber <> 1 Then
			objCurrentCell.ColumnNumber = 4
			MeetingAttendees.CurrentCell = objCurrentCell
		End If
		CalculateMeetingCost()
		mbMinutesModified = True
		Exit Sub
ErrLabel:
	End Sub
	
	Private Sub AttendeesClick(ByVal sender As Object, ByVal e As System.EventArgs)
	End Sub

	''' <summary>
	''' Does the same cursor skipping for the updates grid, whose columns follow the SELECT order:
	''' date, details, action id, update id. Column 2 jumps to column 0 of the next row, and column
	''' 3 goes back to column 1 unless the row is 1.
	''' </summary>
	Private Sub ActionUpdatesCurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		' Ensures that the data grid moves on to the next row and column correctly
		On Error GoTo ErrLabel
		Dim objCurrentCell As DataGridCell = ActionUpdates.CurrentCell
		If objCurrentCell.ColumnNumber = 2 Then
			objCurrentCell.ColumnNumber = 0
			objCurrentCell.RowNumber = objCurrentCell.RowNumber + 1
			ActionUpdates.CurrentCell = objCurrentCell
		End If
		If objCurrentCell.ColumnNumber = 3 And objCurrentCell.RowNumber <> 1 Then
			objCurrentCell.ColumnNumber = 1
			ActionUpdates.CurrentCell = objCurrentCell
		End If
		Exit Sub
ErrLabel:
		Cursor.Current = Cursors.Default
	End Sub

	Private Sub btnCheckOutlookClick(ByVal sender As Object, ByVal e As System.EventArgs)
		' Attempts to retrieve attendees from Outlook appointment
		CheckOutlookProc()
	End Sub

	''' <summary>
	''' Scans the default Outlook calendar, with recurrences expanded, for appointments on the
	''' meeting date at the meeting start time. The start time is the actual one if checked,
	''' otherwise the expected one. Any error, including Outlook refusing access, leads to the
	''' access-denied message.
	''' </summary>
	Private Function CheckOutlookProc() As Boolean
		' This code uses MS Outlook to retrieve the attendees list
		' from the corresponding meeting appointment
		' It retrieves the email addresses and then matches these to the
		' personnel table to get a combo (name)-(email) string and populates
		' the attendees list accordingly.
		On Error GoTo ErrLabel
		Cursor.Current = Cursors.WaitCursor
		Dim blnAttendeesFound As Boolean = False
		Dim blnEmailFound As Boolean
		Dim dtmDate As Date
		Dim dtmStartTime As Date
		Dim objAppointment As Microsoft.Office.Interop.Outlook.AppointmentItem
		Dim objRecipient As Microsoft.Office.Interop.Outlook.Recipient
		Dim objRow As Data.DataRow
		Dim objOutlook As Microsoft.Office.Interop.Outlook.Application
		Dim objOutlookFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
		Dim objOutlookItems As Microsoft.Office.Interop.Outlook.Items
		Dim objOutlookNameSpace As Microsoft.Office.Interop.Outlook.NameSpace
		Dim objVBATable As Data.DataTable
		Dim strBadEmails As String = ""
		Dim strMAPIFolder As String
		Dim strRequiredAttendees As String
		Dim strEmailAddress As String
		Dim strPersonnelRef As String
		strMAPIFolder = "MAPI"
		objOutlook = New Microsoft.Office.Interop.Outlook.Application
		objOutlookNameSpace = objOutlook.GetNamespace(strMAPIFolder)
		objOutlookFolder = objOutlookNameSpace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderCalendar)
		objOutlookItems = objOutlookFolder.Items
		objOutlookItems.IncludeRecurrences = True
		dtmDate = MeetingDate.Value
		dtmStartTime = IIf(MeetingActualStart.Checked = True, MeetingActualStart.Value, MeetingExpectedStart.Value)
		' Each matching appointment clears the attendee table before adding its own recipients, so
		' when several appointments match, only the last one's recipients remain.
		For Each objAppointment In objOutlookItems
			If objAppointment.Start.Date = dtmDate And objAppointment.Start.TimeOfDay.ToString() = FORMAT_DATE(dtmStartTime, ShortTime) Then
				blnAttendeesFound = True
				If Not MeetingAttendees.DataSource Is Nothing Then objVBATable = MeetingAttendees.DataSource
				MeetingAttendees.DataSource = Nothing
				' Empty the existing attendee list - it should have been stored anyway
				objVBATable.Rows.Clear()
				' Get names of attendees from this appointment
				strRequiredAttendees = objAppointment.RequiredAttendees
				' Sometimes encounters a null reference exception with the following line of code
				' This is possible Microsoft Outlook problem (garbage collection)
				strRequiredAttendees = objAppointment.OptionalAttendees
				' Get email addresses
				For Each objRecipient In objAppointment.Recipients
					strEmailAddress = objRecipient.Address
					strPersonnelRef = GET_PERSON_FROM_MAIL_ADDRESS(strEmailAddress)
					' An address that maps to no personnel reference (one equal to 0) is gathered
					' into strBadEmails and reported instead of being added.
					If strPersonnelRef <> CDbl(0) Then
						strRequiredAttendees = GET_REFERENCE_TEXT(strPersonnelRef, "mntPersonnel", False, 0)
						' Imported rows start with all four attendance flags at 0, so they add
						' nothing to the meeting cost until marked as attended.
						objRow = objVBATable.NewRow()
						objRow.Item("mtgAttendeeDisplayName") = strRequiredAttendees
						objRow.Item("mtgAttendeeAttended") = 0
						objRow.Item("mtgAttendeeApologyReceived") = 0
						objRow.Item("mtgAttendeeAbsent") = 0
						objRow.Item("mtgAttendeeCopy") = 0
						objRow.Item("mtgMeetingID") = Val(MeetingCode.Tag)
						objRow.Item("mtgAttendeeID") = strPersonnelRef
						objVBATable.Rows.Add(objRow)
					Else
						strBadEmails = strBadEmails & strEmailAddress & ", "
					End If
				Next
			End If
		Next
		' Release meeting appointment objects
		objOutlook = Nothing
		objOutlookNameSpace = Nothing
		objOutlookItems = Nothing
		objOutlookFolder = Nothing
		Cursor.Current = Cursors.Default
		' Update Attendees list
		If blnAttendeesFound = True Then
			mbMinutesModified = True
			MeetingAttendees.DataSource = objVBATable
			Dim strInform As String
			strInform = "Meeting attendance records have been updated with MS Outlook details."
			If strBadEmails <> "" Then
				strInform = strInform & vbNewLine & "Following attendees could not be matched with welleRio personnel - " & vbNewLine & strBadEmails
			End If
			MsgBox(strInform, MsgBoxStyle.Information, SETTINGS.MsgCaption)
		Else
			MsgBox("Could not retrieve Outlook details for this meeting.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
		End If
		Exit Function
ErrLabel:
		Cursor.Current = Cursors.Default
		MsgBox("An error has occurred retrieving Outlook meeting details. Access denied by MS Outlook.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
	End Function
	
	''' <summary>
	''' Appends the person chosen in MinutesAttendees as a new grid row. Row layout: column 0 name,
	''' columns 1–4 flags at 0, column 5 current meeting id, column 6 person id.
	''' </summary>
	Private Sub btnMinutesAttendeesAddClick(ByVal sender As Object, ByVal e As System.EventArgs)
		'The method adds an attendee to the Attendees list
		On Error GoTo ErrLabel
		' A SelectedValue of 0 means no person is chosen.
		If MinutesAttendees.SelectedValue = 0 Then
			MsgBox("Please select an attendee from the list above.", MsgBoxStyle.Information, SETTINGS.MsgCaption)
			MinutesAttendees.Focus()
			Exit Sub
		End If
		Dim objDataTable As Data.DataTable = MeetingAttendees.DataSource
		Dim objCurrentCell As DataGridCell
		Dim intRowCount As Integer
		Dim objRow As Data.DataRow
		' Check for duplication in the attendees list
		For Each objRow In objDataTable.Rows
			If objRow.Item(6).ToString = MinutesAttendees.SelectedValue Then
				' Duplication warning
				MsgBox("Selected attendee has already been included in the attendees list.", MsgBoxStyle.Information, SETTINGS.MsgCaption)
				MinutesAttendees.Focus()
				Exit Sub
			End If
		Next
		objRow = Nothing
		objRow = objDataTable.NewRow()
		objRow.Item(0) = MinutesAttendees.Text
		objRow.Item(1) = 0
		objRow.Item(2) = 0
		objRow.Item(3) = 0
		objRow.Item(4) = 0
		objRow.Item(5) = mintCurrentMeetingId
		objRow.Item(6) = MinutesAttendees.SelectedValue
		' The grid is unbound while the row is added, then rebound. The cursor moves to the new
		' last row: with 3 existing rows, the new one is row 3.
		MeetingAttendees.DataSource = Nothing
		objDataTable.Rows.Add(objRow)
		intRowCount = objDataTable.Rows.Count - 1
		MeetingAttendees.DataSource = objDataTable
		objCurrentCell = MeetingAttendees.CurrentCell
		objCurrentCell.RowNumber = intRowCount
		MeetingAttendees.CurrentCell = objCurrentCell
		' The cost is not recalculated here; the new row's attended flag is 0, so the total would
		' not change.
		mbMinutesModified = True
		Exit Sub
ErrLabel:
	End Sub

	''' <summary>
	''' Deletes the row under the grid cursor from the bound table, unbinding the grid during the
	''' removal. It then recalculates the cost. Any error shows a message instead of ending
	''' silently.
	''' </summary>
	Private Sub btnMinutesAttendeesRemoveClick(ByVal sender As Object, ByVal e As System.EventArgs)
		'The method removes an attendee from the Attendees list
		On Error GoTo ErrLabel
		MeetingAttendees.Focus()
		Dim intRowNumber As Integer
		Dim objCurrentCell As DataGridCell
		Dim objDataTable As Data.DataTable
		Dim objDataRow As Data.DataRow
		Dim strCellValue As String
		intRowNumber = MeetingAttendees.CurrentRowIndex
		objCurrentCell = MeetingAttendees.CurrentCell
		objCurrentCell.ColumnNumber = 6
		strCellValue = objCurrentCell.ToString()
		objDataTable = MeetingAttendees.DataSource
		If objDataTable IsNot Nothing Then
			' The grid's current row index is a position in the table's default view, which follows
			' the grid's sort order.
			objDataRow = objDataTable.DefaultView(intRowNumber).Row
			MeetingAttendees.DataSource = Nothing
			objDataTable.Rows.Remove(objDataRow)
			MeetingAttendees.DataSource = objDataTable
		End If
		CalculateMeetingCost()
		mbMinutesModified = True
		Exit Sub
ErrLabel:
		MsgBox("Error occurred removing selected Attendee record.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
	End Sub


	''' <summary>
	''' Finds the code of the minutes row whose Tag equals the given id. If several rows match, the
	''' last one wins. An empty id or no match returns an empty string. Results depend on
	''' PopulateMinutesList having filled the list.
	''' </summary>
	Private Function GetMeetingCode(ByVal strMeetingID As String) As String
		' Returns a meeting code given meeting ID
		Dim strMeetingCode As String = ""
		Dim objMinutesListItem As ListViewItem
		If strMeetingID = "" Then
			' Do nothing
		Else
			For Each objMinutesListItem In MinutesList.Items
				If objMinutesListItem.Tag = strMeetingID Then
					strMeetingCode = objMinutesListItem.Text
				End If
			Next
		End If
		GetMeetingCode = strMeetingCode
	End Function

	''' <summary>
	''' Takes the row count, not an index: with 5 rows it moves to row 4. Errors are ignored.
	''' </summary>
	Private Sub ActionUpdatesSelectLastRow(ByVal intRowCount As Integer)
		' Selects the last row of the action updates grid
		On Error GoTo ErrLabel
		Dim objCurrentCell As DataGridCell
		objCurrentCell = ActionUpdates.CurrentCell
		objCurrentCell.RowNumber = intRowCount - 1
		ActionUpdates.CurrentCell = objCurrentCell
		Exit Sub
ErrLabel:
	End Sub

	''' <summary>
	''' Loads the updates for the action whose id is in ActionCode.Tag, so that Tag must be set
	''' before this runs. When the query returns no table, an empty one is bound instead.
	''' </summary>
	Private Function PopulateActionUpdates() As Boolean
		'This function populates the action updates grid on the minutes form
		Dim strSQL As String
		Dim objDataTable As New Data.DataTable
		Dim objDataSet As New Data.DataSet
		Dim objDataGrid As DataGrid
		Dim objDataGridColumnStyle As DataGridColumnStyle
		Dim intActionId As Integer = CInt(Val(ActionCode.Tag))
		Dim intCurrentLength As Integer
		strSQL = "SELECT mtgActionUpdateDate, mtgActionUpdateDetails, mtgActionId, mtgActionUpdateId " & _
				 " FROM mtgMeetingActionUpdate " & _
				 " WHERE mtgActionId = " & intActionId
		GET_DATA_SET(objDataSet, strSQL, SelectionType.None)
		If objDataSet.Tables.Count > 0 Then
			objDataTable = objDataSet.Tables.Item(0)
			' Both branches name the table dtData, so the grid gets the same table name whether or
			' not the query returned data.
			objDataTable.TableName = "dtData"
			intCurrentLength = objDataTable.Rows.Count
		Else
			objDataTable = New Data.DataTable
			objDataTable.TableName = "dtData"
		End If
		objDataGrid = ActionUpdates
		objDataGrid.DataSource = Nothing
		' Users can add update rows in the grid but cannot delete them there.
		objDataTable.DefaultView.AllowDelete = False
		objDataTable.DefaultView.AllowNew = True
		objDataGrid.DataSource = objDataTable
		objDataGrid.Enabled = True
		objDataGrid = Nothing
		objDataGridColumnStyle = Me.ActionUpdates.TableStyles(0).GridColumnStyles(0)
		' The two assignments leave the first column at its original width.
		objDataGridColumnStyle.Width = objDataGridColumnStyle.Width - 10
		objDataGridColumnStyle.Width = objDataGridColumnStyle.Width + 10
		objDataGridColumnStyle = Nothing
		' With one row the cursor is already on it, so the move is made only for two or more rows;
		' with 4 rows it goes to row 3.
		If intCurrentLength > 1 Then
			ActionUpdatesSelectLastRow(intCurrentLength)
		End If
	End Function

	''' <summary>
	''' Finds the clicked action in MeetingSequence.Actions by the id in the row Tag and copies its
	''' fields to the details frame. It then reloads the action's updates.
	''' </summary>
	Private Sub lvwActionsListClick(ByVal sender As Object, ByVal e As System.EventArgs)
		' Populates the Action Details frame based on user selection of a meeting action
		On Error GoTo ErrLabel
		If ActionsList.SelectedItems.Count = 0 Then
			Exit Sub
		End If
		Dim objActionItem As ListViewItem
		Dim objAction As MinutesAction
		Dim intRecordCount As Integer = 0
		objActionItem = Me.ActionsList.SelectedItems.Item(0)
		For Each objAction In Me.MeetingSequence.Actions
			If objAction.ActionId = Val(objActionItem.Tag) Then
			
				With objAction
					ActionCode.Text = .ActionCode.ToString
					' ActionCode.Tag is set here before PopulateActionUpdates reads it further
					' down, so this order must stay.
					ActionCode.Tag = .ActionId.ToString()
					ActionMeetingCode.Tag = .MeetingId.ToString()
					ActionMeetingCode.Text = GetMeetingCode(ActionMeetingCode.Tag)
					ActionDescription.Text = .ActionDetails.ToString
					ActionCreated.Text = FORMAT_DATE(.ActionDate, 0)
					' An empty formatted date is treated as no target date, and the picker is left
					' unchecked.
					If FORMAT_DATE(.ActionTargetDate, 0) <> "" Then
						ActionTarget.Text = FORMAT_DATE(.ActionTargetDate, 0)
						ActionTarget.Checked = True
					Else
						' Setting the control value to Now prevents errors
						ActionTarget.Value = Now
						ActionTarget.Checked = True
						ActionTarget.Checked = False
					End If
					If FORMAT_DATE(.ActionActualDate, 0) <> "" Then
						ActionCompletion.Text = FORMAT_DATE(.ActionActualDate, 0)
						ActionCompletion.Checked = True
					Else
						' Setting the control value to Now prevents errors
						ActionCompletion.Value = Now
						ActionCompletion.Checked = True
						ActionCompletion.Checked = False
					End If
					ActionOwner.SelectedValue = .ActionOwner.ToString
					ActionStatus.SelectedValue = .ActionStatus
					ActionPriority.SelectedValue = .ActionPriority
				End With
				PopulateActionUpdates()
			End If
		Next
		' The edit buttons and the details frame are enabled only when the form is not read-only.
		If Not GET_READ_ONLY() Then
			Me.ActionNew.Enabled = True
			Me.ActionUpdate.Enabled = True
			Me.ActionRemove.Enabled = True
			Me.ActionDetails.Enabled = True
		End If
		' Cleared last, so the freshly loaded action counts as unmodified.
		mbActionsModified = False
		Exit Sub
ErrLabel:
	End Sub

End Class
