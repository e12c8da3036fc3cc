' Handles the meeting task list and the sending of minutes from the main form. Distributing
' minutes checks the selected sequence and meeting, asks for a file, collects addresses from
' flagged attendee rows and opens a filled-in Outlook message for the user to review.
' RetrieveTaskList rebuilds lvwTasks from the database, filtered by mstrCurrentTaskOption and the
' closed-tasks box. Hidden subitems 5 to 7 carry the IDs that OpenSelectedTask uses to jump to the
' matching minutes and action items. Removing a task or changing its status edits the list in
' place, while the back button and task menus swap panels and reload, using mstrSelectedTaskID to
' reselect the task last opened.
Option Strict Off
Option Explicit On

Imports CalreTia
Imports Word = Microsoft.Office.Interop.Word
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Vbe.Interop

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Each failed check returns the user to the minutes tab so the missing field can be fixed. The
	''' finished message is only displayed, never sent from code, so the user can review it in
	''' Outlook.
	''' </summary>
	Private Sub btnDistributeMinutesClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDistributeMinutes.Click
		
		On Error GoTo ErrorHandler
		
		Dim pdtbDetails As DataTable
		Dim pdtrDetail As DataRow
		
		Dim pofdMinutes As OpenFileDialog = New OpenFileDialog
		Dim pstrEmailAddress As String
		Dim pstrPathedFile As String = ""
		Dim pappOutlook As Outlook.Application
		Dim pappOutlookMessage As Outlook.MailItem
		Dim pappOutlookNamespace As Outlook.NameSpace
		Dim pstrDistributionList As String = ""
		Dim pstrSubject As String
		Dim pstrMessage As String
		Dim pstrPersonID As String
		Dim pstrPersonName As String
		Dim pstrErrorList As String = ""
		
		pappOutlook = New Outlook.Application
		pappOutlookNamespace = pappOutlook.GetNamespace("MAPI")
		
		
		' Val gives 0 for blank or non-numeric text, so an empty ID and a zero ID both count as no
		' sequence selected.
		If Val(txtSequenceId.Text) = 0 Then
			MsgBox("Please select a meeting sequence.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
			tabMinutesActions.SelectedTab = tbpMinutes
			Exit Sub
		End If
		
		If txtSequenceTitle.Text = "" Then
			MsgBox("Please enter a title for the meeting sequence.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
			tabMinutesActions.SelectedTab = tbpMinutes
			txtSequenceTitle.Focus()
			Exit Sub
		End If
		
		' The meeting's ID is kept in the code box's Tag and the user-entered code in its Text;
		' both must be present.
		If Val(txtMeetingCode.Tag) = 0 Then
			MsgBox("Please select a meeting.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
			tabMinutesActions.SelectedTab = tbpMinutes
			lvwMinutesList.Focus()
			Exit Sub
		End If
		
		If txtMeetingCode.Text = "" Then
			MsgBox("Please enter a code for the selected meeting.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
			tabMinutesActions.SelectedTab = tbpMinutes
			lvwMinutesList.Focus()
			Exit Sub
		End If
		
		
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		'--------------------------------------------------------------------------------
		'   choose minutes file
		'--------------------------------------------------------------------------------
		pofdMinutes.InitialDirectory = "c:\My Documents"
		pofdMinutes.Title = " Documents"
		pofdMinutes.Filter = "Excel Spreadsheets (*.xls)|*.xls|PowerPoint Presentations(*.ppt)|*.ppt|Project Documents (*.mpp)|*.mpp|Word Documents (*.doc)|*.doc|All files (*.*)|*.*"
		' FilterIndex is 1-based, so 5 opens the dialog on "All files (*.*)".
		pofdMinutes.FilterIndex = 5
		pofdMinutes.RestoreDirectory = True
		
		If pofdMinutes.ShowDialog() = Windows.Forms.DialogResult.OK Then
			pstrPathedFile = pofdMinutes.FileName
		End If
		' A cancelled dialog leaves the path empty, which is treated here as no document chosen.
		If pstrPathedFile = "" Then
			MsgBox("No document selected for distribution.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
			Exit Sub
		End If
		
		Refresh()
		'--------------------------------------------------------------------------------
		'   build distribution list
		'--------------------------------------------------------------------------------
		pdtbDetails = dtgMeetingAttendees.DataSource
		' With no bound table the list stays empty and the warning below is shown.
		If pdtbDetails Is Nothing = False Then
			For Each pdtrDetail In pdtbDetails.Rows
				' A person is included when any one of the four flags is the text "1"; rows with
				' all flags 0 or null are skipped without notice.
				If (pdtrDetail("mtgAttendeeAttended").ToString = "1") Or (pdtrDetail("mtgAttendeeApologyReceived").ToString = "1") Or (pdtrDetail("mtgAttendeeCopy").ToString = "1") Or (pdtrDetail("mtgAttendeeAbsent").ToString = "1") Then
					pstrPersonID = pdtrDetail("mtgAttendeeID").ToString
					pstrEmailAddress = VelvidexUtilities.GetEmailAddress(pstrPersonID)
					If pstrEmailAddress <> "" Then
						' Addresses are joined with "; ", Outlook's recipient separator; two
						' people give "a; b; " before trimming.
						pstrDistributionList = pstrDistributionList & pstrEmailAddress & "; "
					Else
						' People without an address are collected by name for one warning rather
						' than stopping the distribution.
						pstrPersonName = CStr(VelvidexUtilities.GetReferenceText(pstrPersonID, "mntPersonnel", False, 0))
						pstrErrorList = pstrErrorList & pstrPersonName & "; "
					End If
				End If
			Next pdtrDetail
			If Len(pstrDistributionList) > 0 Then
				' Drops the trailing two-character separator, so "a; b; " becomes "a; b".
				pstrDistributionList = Microsoft.VisualBasic.Left(pstrDistributionList, Len(pstrDistributionList) - 2)
			End If
		End If
		' This only warns; the message is still created with an empty To line so recipients can be
		' added in Outlook.
		If Len(pstrDistributionList) = 0 Then
			MsgBox("No attendee recipients selected for distribution list.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
		End If
		If Len(pstrErrorList) > 0 Then
			' Replaces the trailing "; " with a full stop, so "Ann; Bob; " is shown as "Ann;
			' Bob.".
			pstrErrorList = Microsoft.VisualBasic.Left(pstrErrorList, Len(pstrErrorList) - 2) & "."
			MsgBox("The following attendees could not be included in the distribution list" & vbCrLf & "as email addresses have not been defined, " & vbCrLf & pstrErrorList, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
		End If
		'--------------------------------------------------------------------------------
		'   generate message
		'--------------------------------------------------------------------------------
		pstrSubject = "Meeting Minutes " & VelvidexUtilities.FormatDate((dtpMeetingDate.Value), 4) & " (" & txtMeetingCode.Text & ") " & txtSequenceTitle.Text
		' The body repeats the sequence title and meeting date that also appear in the subject.
		pstrMessage = "Dear All" & vbCrLf & vbCrLf
		pstrMessage = pstrMessage & "Please find attached the minutes for the following meeting:"
		pstrMessage = pstrMessage & vbCrLf & vbCrLf
		pstrMessage = pstrMessage & txtSequenceTitle.Text & vbCrLf
		pstrMessage = pstrMessage & VelvidexUtilities.FormatDate(dtpMeetingDate.Value, 4)
		pstrMessage = pstrMessage & vbCrLf & vbCrLf & "Kind regards"
		
		pappOutlookMessage = pappOutlook.CreateItem(Outlook.OlItemType.olMailItem)
		pappOutlookMessage.Subject = pstrSubject
		pappOutlookMessage.To = pstrDistributionList
		pappOutlookMessage.Body = pstrMessage
		' The chosen file is attached by its full path.
		pappOutlookMessage.Attachments.Add(pstrPathedFile)
		' Display opens the message for editing and returns; sending is left to the user.
		pappOutlookMessage.Display()
		
		pappOutlook = Nothing
		pappOutlookNamespace = Nothing
		
		Cursor.Current = System.Windows.Forms.Cursors.Default
		
		Exit Sub
		
ErrorHandler: 
		VelvidexUtilities.ExceptionHandler()
		MsgBox("An error occurred distributing minutes.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "WelleRio")
		
	End Sub
	
	''' <summary>
	''' Fetches every meeting task, applies the closed-task and owner filters row by row in code,
	''' fills lvwTasks, then restores the selection and button states. Returns True on success and
	''' False after reporting an error.
	''' </summary>
	Public Function RetrieveTaskList() As Boolean
		
		Dim pdstTasks As DataSet
		Dim pstrSQLSelect As String
		
		On Error GoTo ErrorHandler
		
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		' Added clear of current parent tree
		'A user leaving to a new page can cause crashes if tree is not cleared
		VelvidexUtilities.ClearCurrentParentTree()
		
		lvwTasks.Items.Clear()
		
		' Column 1 shows the owner's name in the all-tasks view and the fixed text "Meeting -
		' Action" in the personal view.
		If mstrCurrentTaskOption = "ALL" Then
			lvwTasks.Columns(1).Text = "Owner"
		Else
			lvwTasks.Columns(1).Text = "Type"
		End If
		
		' The LEFT JOINs keep every task row even when tskAssociatedID matches no programme,
		' project or organisation; the joined names are not read below.
		pstrSQLSelect = "SELECT tskTaskList.*, prgProgramme.prgProgrammeName, prjProject.prjProjectName, orgOrganisation.orgOrganisationName " & " FROM ((tskTaskList LEFT JOIN prgProgramme ON tskTaskList.tskAssociatedID = prgProgramme.prgProgrammeId) " & " LEFT JOIN prjProject ON tskTaskList.tskAssociatedID = prjProject.prjProjectId) " & " LEFT JOIN orgOrganisation ON tskTaskList.tskAssociatedID = orgOrganisation.orgOrganisationId"
		
		pstrSQLSelect = pstrSQLSelect & " WHERE tskAssociatedType = 'MTG' "
		' Sorting by target date, then task ID, sets the initial list order.
		pstrSQLSelect = pstrSQLSelect & " ORDER BY tskTaskList.tskTargetDate, tskTaskList.tskTaskID "
		
		VelvidexUtilities.GetDataSet(pdstTasks, pstrSQLSelect, Velvidex.SelectionType.None)
		
		If pdstTasks.Tables.Count > 0 Then
			Dim ptblTasks As DataTable
			Dim pitmTasks As System.Windows.Forms.ListViewItem
			Dim pintCounter As Integer
			Dim pdtrTask As DataRow
			Dim pstrTaskComplete As String
			Dim pdteTargetDate As Date
			Dim pstrTargetDate As String
			Dim pcolPriorityColour As System.Drawing.Color
			Dim pstrTaskId As String
			Dim pstrOwnerID As String
			Dim pstrAssociatedID As String
			Dim pstrTableItemID As String
			Dim pstrChildTableItemId As String
			Dim pstrTaskDetails As String
			Dim pstrTaskType As String
			Dim pstrOwner As String
			Dim pstrPriorityCode As String
			
			ptblTasks = pdstTasks.Tables(0)
			For Each pdtrTask In pdstTasks.Tables(0).Rows
				pstrTaskComplete = pdtrTask("tskTaskCompleted").ToString
				' With the box unchecked only rows whose completed flag is "1" are dropped; "2"
				' (pending closure) still shows.
				If (chkIncludeClosedTasks.Checked = True) Or (chkIncludeClosedTasks.Checked = False And pstrTaskComplete <> "1") Then
					pstrOwnerID = pdtrTask("tskPersonID").ToString
					' In the personal view a task is kept only when its owner ID string equals the
					' logged-in user's ID.
					If (mstrCurrentTaskOption = "ALL") Or (pstrOwnerID = Velvidex.VelvidexUser.UserID) Then
						' Stored codes 0, 1 and 2 become Open, Closed and Pending Closure; any
						' other value is shown unchanged.
						If pstrTaskComplete = "1" Then
							pstrTaskComplete = "Closed"
						End If
						If pstrTaskComplete = "0" Then
							pstrTaskComplete = "Open"
						End If
						If pstrTaskComplete = "2" Then
							pstrTaskComplete = "Pending Closure"
						End If
						
						pstrTaskId = pdtrTask("tskTaskID").ToString
						pstrAssociatedID = pdtrTask("tskAssociatedID").ToString
						pstrTableItemID = pdtrTask("tskTableItemID").ToString
						pstrChildTableItemId = pdtrTask("tskChildTableItemID").ToString
						
						pstrTaskDetails = pdtrTask("tskTaskDetails").ToString
						pstrTaskDetails = VelvidexUtilities.FormatSingleLineDisplay(pstrTaskDetails)

						pstrTaskType = pdtrTask("tskTaskType").ToString
					
						pstrTargetDate = pdtrTask("tskTargetDate").ToString
						' A Date set to Nothing holds its minimum value, so a blank or unparsable
						' target date never counts as overdue and the raw text is displayed.
						pdteTargetDate = Nothing
						If (pstrTargetDate <> "") And (IsDate(pstrTargetDate) = True) Then
							pdteTargetDate = CDate(pstrTargetDate)
							pstrTargetDate = VelvidexUtilities.FormatDate(CDate(pstrTargetDate), FormatDateType.DisplayDate)
						End If
						
						pstrPriorityCode = pdtrTask("tskTaskPriority").ToString
						' The priority code is replaced by its reference text, whose first letter
						' then picks the cell colour.
						pstrPriorityCode = CStr(VelvidexUtilities.GetReferenceText(pstrPriorityCode, "mntPriorityStatus", False, 0))
						If mstrCurrentTaskOption = "ALL" Then
							pstrOwner = CStr(VelvidexUtilities.GetReferenceText(pstrOwnerID, "mntPersonnel", False, 0))
						Else
							pstrOwner = "Meeting - Action"
						End If
					
						' For example text starting "H" gets Tomato, "M" Gold and "L" LimeGreen;
						' anything else, including empty, keeps the window colour.
						Select Case Microsoft.VisualBasic.Left(pstrPriorityCode, 1)
							Case "M"
								pcolPriorityColour = Color.Gold
							Case "H"
								pcolPriorityColour = Color.Tomato
							Case "L"
								pcolPriorityColour = Color.LimeGreen
							Case Else
								pcolPriorityColour = System.Drawing.SystemColors.Window
						End Select
						
						pitmTasks = Nothing
						pitmTasks = New System.Windows.Forms.ListViewItem("")
						' Per-cell colours only show while UseItemStyleForSubItems is False;
						' closed rows switch it on, so the whole row turns grey and the priority
						' and overdue colours are hidden.
						pitmTasks.UseItemStyleForSubItems = False
						If pstrTaskComplete = "Closed" Then
							pitmTasks.UseItemStyleForSubItems = True
							pitmTasks.BackColor = System.Drawing.SystemColors.InactiveCaptionText
						End If
						pitmTasks.Tag = pstrTaskId
						' Adds 14 blank subitems so indexes 1 to 14 exist; the item's own text is
						' subitem 0.
						For pintCounter = 1 To 14
							pitmTasks.SubItems.Add("")
						Next pintCounter
						
						pitmTasks.Text = pstrTargetDate
						
						' A task is overdue when its target date is before today and it is Open;
						' one due yesterday gets a Tomato date cell, while Pending Closure never
						' does.
						If (System.DateTime.Today > pdteTargetDate) And (pstrTaskComplete.ToLower = "Open".ToLower) Then
							pitmTasks.SubItems(0).BackColor = System.Drawing.Color.Tomato
						End If
						
						pitmTasks.SubItems(1).Text = pstrOwner
						pitmTasks.SubItems(2).Text = pstrTaskDetails
						pitmTasks.SubItems(3).BackColor = pcolPriorityColour
						pitmTasks.SubItems(3).Text = pstrPriorityCode
						pitmTasks.SubItems(4).Text = pstrTaskComplete
						' Subitems 5 to 7 sit in columns kept at zero width by
						' lvwTasksCursorChanged; OpenSelectedTask reads them back.
						pitmTasks.SubItems(5).Text = pstrAssociatedID
						pitmTasks.SubItems(6).Text = pstrTableItemID
						pitmTasks.SubItems(7).Text = pstrChildTableItemId
						lvwTasks.Items.Add(pitmTasks)
						
					End If
				End If
			Next pdtrTask
			
			ptblTasks = Nothing
		End If
		
		chkIncludeClosedTasks.Visible = True
		' Only users whose access level is 0 are shown the remove button.
		If Velvidex.VelvidexUser.UserAccess = 0 Then
			btnRemoveTask.Visible = True
		End If
		
		btnOpen.Visible = True
		' show change status button (for now anyone can do it)
		btnStatus.Visible = True
		' display buttons
		btnBack.Visible = False
		btnPrintTasks.Visible = True
		
		If lvwTasks.Items.Count > 0 Then
			' Reselects the task last opened if it is still listed; if it has been filtered out,
			' nothing is selected.
			If mstrSelectedTaskID <> "" Then
				Dim pitmTasks As ListViewItem
				For Each pitmTasks In lvwTasks.Items
					If pitmTasks.Tag.ToString = mstrSelectedTaskID Then
						pitmTasks.Selected = True
						pitmTasks.EnsureVisible()
					End If
				Next pitmTasks
			Else
				lvwTasks.Items(0).Selected = True
				lvwTasks.Items(0).EnsureVisible()
			End If
			' Called directly so the status button caption matches the selected row.
			lvwTasksClick(lvwTasks, New System.EventArgs())
			lvwTasks.Focus()
			btnRemoveTask.Enabled = True
			btnOpen.Enabled = True
			' show change status button (for now anyone can do it)
			btnStatus.Visible = True
			btnPrintTasks.Visible = True
		Else
			btnRemoveTask.Enabled = False
			btnOpen.Enabled = False
			btnStatus.Visible = False
			btnPrintTasks.Visible = False
		End If
		
		' The task list has nothing to save, so all three save controls are turned off.
		btnSave.Enabled = False
		mnuMainSave.Enabled = False
		tbrMainSave.Enabled = False
		
		Cursor.Current = System.Windows.Forms.Cursors.Default
		
		RetrieveTaskList = True
		Exit Function
		
ErrorHandler: 
		VelvidexUtilities.ExceptionHandler()
		RetrieveTaskList = False
		MsgBox("An error occurred retrieving task list.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "WelleRio")
		Exit Function
	End Function
	
	''' <summary>
	''' Column 0 passes True and column 3 passes 2 to the shared sorter; every other column passes
	''' False and 0.
	''' </summary>
	Private Sub lvwTasksColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwTasks.ColumnClick
		Dim pintColumn As Integer = 0
		Dim pblnSort As Boolean
		
		If e.Column = 0 Then
			pblnSort = True
		End If
		
		If e.Column = 3 Then
			pintColumn = 2
		End If
		
		VelvidexUtilities.ColumnClick(lvwTasks, e.Column, pblnSort, pintColumn)
		
	End Sub
	
	''' <summary>
	''' Puts columns 5 to 7 back to zero width whenever the user's cursor changes over the list, so
	''' the hidden IDs stay out of view.
	''' </summary>
	Private Sub lvwTasksCursorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTasks.CursorChanged
		Dim intColumn As Integer
		' ensure hidden columns remain hidden
		For intColumn = 5 To 7
			If lvwTasks.Columns(intColumn).Width <> 0 Then
				lvwTasks.Columns(intColumn).Width = 0
			End If
		Next intColumn
	End Sub
	
	Private Sub lvwTasksDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTasks.DoubleClick
		OpenSelectedTask()
		
	End Sub
	
	''' <summary>
	''' Loads the selected task's meeting sequence, selects the minutes and action items whose tags
	''' match the task's hidden IDs, and swaps the task panel for the minutes and actions tabs. The
	''' task ID is kept in mstrSelectedTaskID so the list can reselect it on return.
	''' </summary>
	Private Function OpenSelectedTask() As Boolean
		On Error GoTo ControlError
		
		Dim pblnExit As Boolean = False
		Dim pitmTask As System.Windows.Forms.ListViewItem
		Dim pitms As System.Windows.Forms.ListViewItem
		
		Dim pstrSequenceID As String
		Dim pstrMinutesID As String
		Dim pstrActionID As String
		
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		
		If lvwTasks.SelectedItems.Count = 0 Then
			Exit Function
		End If
		
		pitmTask = lvwTasks.SelectedItems(0)
		mstrSelectedTaskID = CStr(pitmTask.Tag)
		
		pstrSequenceID = pitmTask.SubItems(5).Text
		pstrMinutesID = pitmTask.SubItems(6).Text
		pstrActionID = pitmTask.SubItems(7).Text
		' Val then CInt turns a blank sequence ID into 0.
		mintCurrentSequenceId = CInt(Val(pstrSequenceID))
		' mintCurrentSequenceId must be set before the form is cleared and the sequence
		' repopulated from it.
		ClearControl()
		PopulateMeetingSequence()
		
		If tabMinutesActions.Enabled = False Then
			tabMinutesActions.Enabled = True
		End If
		
		tabMinutesActions.SelectedTab = tbpActions
		
		' The loop does not stop at a match, so every item with a matching tag is selected; if
		' none matches, the first minutes item is used.
		For Each pitms In lvwMinutesList.Items
			If pitms.Tag.ToString = pstrMinutesID Then
				pitms.Selected = True
				Call SelectListViewItem("M", lvwMinutesList)
				pblnExit = True
			End If
		Next pitms
		If pblnExit = False Then
			If lvwMinutesList.Items.Count > 0 Then
				lvwMinutesList.Items(0).Selected = True
				Call SelectListViewItem("M", lvwMinutesList)
			End If
		End If
		
		pblnExit = False
		pitms = Nothing
		' Only the action lookup reports a failure; a missing minutes item falls back silently to
		' the first one.
		For Each pitms In lvwActionsList.Items
			If pitms.Tag.ToString = pstrActionID Then
				pitms.Selected = True
				Call SelectListViewItem("A", lvwActionsList)
				pblnExit = True
			End If
		Next pitms
		
		lvwActionsList.Focus()
		
		If pblnExit = False Then
			MsgBox("Unable to locate item assigned in current task.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
		End If
		
		' The task panel is hidden until BackToTasks shows it again.
		tabMinutesActions.Visible = True
		tabWelleRioTasks.Visible = False
		btnBack.Visible = True
		btnSave.Enabled = False
		mnuMainSave.Enabled = False
		tbrMainSave.Enabled = False
		
		chkIncludeClosedTasks.Visible = False
		
		Cursor.Current = System.Windows.Forms.Cursors.Default
		Exit Function
		
ControlError: 
		MsgBox("Task Display error occurred.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
		Exit Function
		
	End Function
	
	Private Sub btnOpenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
		OpenSelectedTask()
	End Sub
	
	''' <summary>
	''' Only sets the status button caption: "Re-open" when the status starts with "C", otherwise
	''' "Close", so Pending Closure gets "Close".
	''' </summary>
	Private Sub lvwTasksClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwTasks.Click
		Dim pitmTask As System.Windows.Forms.ListViewItem
		Dim pstrTaskclosed As String
		Dim pstrTaskDescription As String = ""
		
		If lvwTasks.SelectedItems.Count <= 0 Then
			Exit Sub
		End If
		pitmTask = lvwTasks.SelectedItems(0)
		pstrTaskDescription = pitmTask.SubItems(2).Text
		pstrTaskclosed = pitmTask.SubItems(4).Text
		
		If Microsoft.VisualBasic.Left(pstrTaskclosed, 1) = "C" Then
			btnStatus.Text = "Re-open"
		Else
			btnStatus.Text = "Close"
		End If
		
	End Sub
	
	Private Sub btnRemoveTaskClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveTask.Click
		Dim pintResponse As MsgBoxResult
		Dim piintIndex As Integer
		Dim pitmTask As System.Windows.Forms.ListViewItem
		Dim pstrSelectedTaskID As String
		
		
		' Confirmation is asked before the selection is checked, so answering Yes with nothing
		' selected leads to the second message.
		pintResponse = MsgBox("Are you sure you wish to proceed with deleting the selected task?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "WelleRio")
		If pintResponse <> MsgBoxResult.Yes Then
			Exit Sub
		End If
		
		If lvwTasks.SelectedItems.Count = 0 Then
			MsgBox("No task selected for removal", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "WelleRio")
			Exit Sub
		Else
			pitmTask = lvwTasks.SelectedItems(0)
			If pitmTask Is Nothing = False Then
				' The index is kept before removal so a neighbouring row can be selected
				' afterwards.
				piintIndex = pitmTask.Index
				pstrSelectedTaskID = CStr(pitmTask.Tag)
				' The row leaves the list before the database delete, so if the delete fails the
				' task stays hidden until the next reload.
				lvwTasks.Items.Remove(pitmTask)
			End If
			' A tag of 0 means there is no stored task to delete.
			If CDbl(pstrSelectedTaskID) <> 0 Then
				RemoveTask(pstrSelectedTaskID)
			End If
		End If
		If lvwTasks.Items.Count = 0 Then
			btnRemoveTask.Enabled = False
			btnOpen.Enabled = False
			btnStatus.Visible = False
		Else
			' Deleting the last of five rows (index 4) leaves four, so index 3 is selected
			' instead.
			If piintIndex > lvwTasks.Items.Count - 1 Then
				lvwTasks.Items(lvwTasks.Items.Count - 1).Selected = True
			Else
				lvwTasks.Items(piintIndex).Selected = True
			End If
			lvwTasksClick(lvwTasks, New System.EventArgs())
			lvwTasks.Focus()
		End If
		
	End Sub
	
	
	''' <summary>
	''' Deletes the task record whose ID is given as text; Val turns a non-numeric ID into 0.
	''' </summary>
	Private Function RemoveTask(ByVal strTaskId As String) As Boolean
		
		On Error GoTo ErrorHandler
		
		Dim pclsTask As CalreTia.Task
		
		pclsTask = New CalreTia.Task
		pclsTask.Delete(CInt(Val(strTaskId)))
		
		Exit Function
		
ErrorHandler: 
		RemoveTask = False
		VelvidexUtilities.ExceptionHandler()
		MsgBox("An error has occurred during database update removing task.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "WelleRio")
		
		Exit Function
	End Function
	
	''' <summary>
	''' Each toggle of the box reloads the whole list from the database.
	''' </summary>
	Private Sub chkIncludeClosedTasksCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeClosedTasks.CheckedChanged
		RetrieveTaskList()
	End Sub
	
	''' <summary>
	''' Flips the stored task between completed and open, saves it, then updates the row in place
	''' instead of reloading the list.
	''' </summary>
	Private Sub btnStatusClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStatus.Click
		Dim pclsTasks As CalreTia.Task
		Dim piintIndex As Integer
		Dim pitmTask As System.Windows.Forms.ListViewItem
		Dim pstrTaskID As String
		
		On Error GoTo ErrorHandler
		
		' add change status functionality
		' get selected item id
		pclsTasks = New CalreTia.Task
		If lvwTasks.SelectedItems.Count = 0 Then
			MsgBox("No task selected for status change.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "WelleRio")
			Exit Sub
		Else
			pitmTask = lvwTasks.SelectedItems(0)
			If pitmTask Is Nothing = True Then
				Exit Sub
			End If
			pstrTaskID = CStr(pitmTask.Tag)
			If Val(pstrTaskID) = 0 Then
				Exit Sub
			End If
		End If
		
		pclsTasks.Retrieve(CInt(pstrTaskID))
		With pclsTasks
			.TaskCompleted = Not (.TaskCompleted)
			' TaskStatus follows the new completed flag as 1 or 0.
			.TaskStatus = IIf(.TaskCompleted, 1, 0)
			' The completed date is set to today both when closing and when re-opening.
			.CompletedDate = Today
			.TaskModifiedBy = CInt(Velvidex.VelvidexUser.UserID)
			.TaskModified = True
			
			' The row only changes when the update succeeds; on failure it keeps its old status.
			If .Update(False) = False Then
				MsgBox("An error has occurred updating the current task.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "WelleRio")
			Else
				' Only "Closed" or "Open" is written here, so a Pending Closure row becomes one of
				' these.
				pitmTask.SubItems(4).Text = CStr(IIf(.TaskCompleted, "Closed", "Open"))
				If .TaskCompleted Then
					pitmTask.UseItemStyleForSubItems = True
					pitmTask.BackColor = System.Drawing.SystemColors.InactiveCaptionText
				Else
					pitmTask.UseItemStyleForSubItems = False
					pitmTask.BackColor = System.Drawing.SystemColors.Window
				End If
				' With closed tasks hidden, a newly closed task leaves the list and a neighbour is
				' selected just as after a removal.
				If chkIncludeClosedTasks.Checked = False And .TaskCompleted = True Then
					piintIndex = pitmTask.Index
					lvwTasks.Items.Remove(pitmTask)
					If lvwTasks.Items.Count = 0 Then
						btnRemoveTask.Enabled = False
						btnOpen.Enabled = False
						btnStatus.Visible = False
					Else
						If piintIndex > lvwTasks.Items.Count - 1 Then
							lvwTasks.Items(lvwTasks.Items.Count - 1).Selected = True
						Else
							lvwTasks.Items(piintIndex).Selected = True
						End If
						lvwTasksClick(lvwTasks, New System.EventArgs())
						lvwTasks.Focus()
					End If
				Else
					btnStatus.Text = CStr(IIf(pitmTask.SubItems(4).Text = "Closed", "Re-open", "Close"))
				End If
			End If
		End With
		
		Exit Sub
		
ErrorHandler: 
		VelvidexUtilities.ExceptionHandler()
		MsgBox("An error has occurred updating task status.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "WelleRio")
		
	End Sub
	
	Private Sub btnBackClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
		' A False result from CheckDetailSave cancels the move back to the task list.
		If (CheckDetailSave() = False) Then
			Exit Sub
		End If
		BackToTasks()
	End Sub
	
	''' <summary>
	''' mstrCurrentTaskOption is left as it is, so the list comes back in the same view and
	''' reselects the task that was opened.
	''' </summary>
	Private Sub BackToTasks()
		' move back to task list
		btnSave.Enabled = False
		mnuMainSave.Enabled = False
		tbrMainSave.Enabled = False
		tabMinutesActions.Visible = False
		tabWelleRioTasks.Visible = True
		RetrieveTaskList()
	End Sub
	
	Private Sub mnuMainTasksPersonnelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainTasksPersonnel.Click
		If (CheckDetailSave() = False) Then
			Exit Sub
		End If
		tabMinutesActions.Visible = False
		tabWelleRioTasks.Visible = True
		Refresh()
		
		' Any value other than "ALL" gives the personal filter in RetrieveTaskList.
		mstrCurrentTaskOption = "P"
		RetrieveTaskList()
	End Sub
	
	Private Sub mnuMainTasksAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainTasksAll.Click
		If (CheckDetailSave() = False) Then
			Exit Sub
		End If
		tabMinutesActions.Visible = False
		tabWelleRioTasks.Visible = True
		Refresh()
		
		mstrCurrentTaskOption = "ALL"
		RetrieveTaskList()
	End Sub

	Private Sub mnuMainAuditClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainAudit.Click
		Dim frmAudit As frmVelvidexAuditTrail

		frmAudit = New frmVelvidexAuditTrail
		' The dialog opens at the mouse pointer.
		frmAudit.Location = System.Windows.Forms.Cursor.Position

		frmAudit.ShowDialog()
		' Disposed once the modal dialog closes.
		frmAudit.Dispose()
		frmAudit = Nothing

	End Sub

	Private Sub mnuMainUserMaint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainUserMaint.Click
		' The program sits beside this one: a bare name is looked up in the working directory
		' under Mono, which need not be the program folder. Quoted for the blanks in the path.
		Dim pstrApplication As String = """" & Velvidex.mstrApplicationPath & "WelleRio User Maintenance.exe" & """"
		Dim pstrPassword As String
		Dim pstrUserID As String = Velvidex.VelvidexUser.UserID
		pstrPassword = Velvidex.VelvidexUser.UserPassword
		Try
			' Shell raises an exception when the program cannot be started, which is caught below.
			Call Shell(pstrApplication & " /user=" & pstrUserID & " /pwd=" & pstrPassword, AppWinStyle.NormalFocus)
		Catch ex As Exception
			MsgBox("User Maintenance application incorrectly configured. Application not found.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "WelleRio")
		End Try

	End Sub
	
	Private Sub mnuMainReportsMeetingTasksClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainReportsMeetingTasks.Click
		' Reports 0 to 2 come from the reports menu; report 3, the task print, is shared by the
		' menu item and the button below.
		MeetingsReporting(0)
	End Sub
	
	Private Sub mnuMainReportsMeetingList1Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainReportsMeetingList1.Click
		MeetingsReporting(1)
	End Sub
	
	Private Sub mnuMainReportsMeetingList2Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainReportsMeetingList2.Click
		MeetingsReporting(2)
	End Sub
	
	Private Sub mnuPrintTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintTasks.Click
		MeetingsReporting(3)
	End Sub
	
	Private Sub btnPrintTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintTasks.Click
		MeetingsReporting(3)
	End Sub
End Class
