' Fills and sets up the meeting form's list view and data grids for actions, attendees and action
' updates, tracks unsaved edits, and resets the form's fields. The two grids need their calls in
' order: the Initialise routines install a table style mapped to a table named dtData. The
' Populate routines then rename their query result to dtData and resize the first column style by
' index, so that style must already exist. Three modified flags are set by control change events,
' read by CheckModifiedFlag, and cleared by CheckDetailSave and the Clear routines. Meeting and
' action ids pass between routines through control Tag properties and the form's current meeting
' and sequence ids.
Option Strict Off
Option Explicit On
Imports Velvidex
Imports CalreTia

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " MINUTES & ACTIONS "
    ''' <summary>
    ''' Rebuilds lvwActionsList from MeetingSequence.Actions, one row per action that passes the
    ''' filter below, and sends any error to the shared exception handler.
    ''' </summary>
    Private Function PopulateActionsList() As Boolean
        ' Purpose : Populates the Actions List box for the
        '           currently selected meeting, using 
        '           the sequence object.
        ' Created : 19/6/8
        '  Modification History :
        '
        '  Date      By          Reason

        On Error GoTo ErrHandler

        Dim objAction As CalreTia.MinutesAction
        Dim bAddAction As Boolean
        Dim objNewListItem As ListViewItem
        Dim strActionOwner As String
        Dim strActionStatus As String
        With lvwActionsList
            .Items.Clear()
            For Each objAction In MeetingSequence.Actions
                With objAction
                    bAddAction = False
                    strActionStatus = .ActionStatus.ToString
                    ' Val of an empty or non-numeric tag gives 0, which is how a cleared form is
                    ' treated as a new meeting, since ClearMinutesFields sets this tag to an empty
                    ' string.
                    If Val(txtMeetingCode.Tag) = 0 Then
                        'a new meeting.. no need to filter the 
                        'actions.. there aren't any
                        bAddAction = True
                    Else
                        ' The two tests set the flag independently, so either one is enough: with
                        ' tag 12, an action from meeting 7 with status O is added, while one from
                        ' meeting 7 with status C is not, and an action from meeting 12 is added
                        ' whatever its status.
                        If .MeetingId = Val(txtMeetingCode.Tag) Then
                            bAddAction = True
                        End If
                        If strActionStatus <> "C" Then
                            'don't bother showing completed actions 
                            'in this list
                            bAddAction = True
                        End If
                    End If

                    If bAddAction Then
                        ' The raw codes are swapped for display text from the mntMinutesStatus and
                        ' mntPersonnel reference lists; the status is translated only after the C
                        ' test above has used the raw code.
                        strActionStatus = VelvidexUtilities.GetReferenceText _
                               (strActionStatus, "mntMinutesStatus", False, 0)
                        strActionOwner = VelvidexUtilities.GetReferenceText _
                         (.ActionOwner.ToString, "mntPersonnel", False, 0)
                        objNewListItem = Nothing
                        ' The action code fills the first column and the action id is kept as a
                        ' string in Tag so a selected row can be traced back to its action; the
                        ' subitems follow in column order details, owner, created date, target,
                        ' actual, status and meeting id.
                        objNewListItem = New ListViewItem(.ActionCode)
                        objNewListItem.Tag = .ActionId.ToString
                        'display formatted text to list pane
                        objNewListItem.SubItems.Add(VelvidexUtilities.FormatSingleLineDisplay(.ActionDetails))
                        objNewListItem.SubItems.Add(strActionOwner)
                        objNewListItem.SubItems.Add(VelvidexUtilities.FormatDate(.ActionDate, FormatDateType.DisplayDate))
                        objNewListItem.SubItems.Add(VelvidexUtilities.FormatDate(.ActionTargetDate, FormatDateType.DisplayDate))
                        objNewListItem.SubItems.Add(VelvidexUtilities.FormatDate(.ActionActualDate, FormatDateType.DisplayDate))
                        objNewListItem.SubItems.Add(strActionStatus)
                        objNewListItem.SubItems.Add(.MeetingId.ToString)
                        lvwActionsList.Items.Add(objNewListItem)
                    End If
                End With
            Next
        End With

        ' Only the empty case is handled here; a non-empty list leaves the details group's enabled
        ' state as it was.
        If lvwActionsList.Items.Count = 0 Then
            grpActionDetails.Enabled = False
        End If

        Exit Function
        '-----------------
ErrHandler:
        '-----------------
        VelvidexUtilities.ExceptionHandler()
    End Function

    ''' <summary>
    ''' Loads the attendees of mintCurrentMeetingId into dtgMeetingAttendees, sorted by surname then
    ''' forenames, and recalculates the meeting cost. It relies on InitialiseAttendeeDataGrid having
    ''' run, because the table style and its first column style are used here.
    ''' </summary>
    Private Function PopulateAttendees() As Boolean
        'Purpose - Populate Attendees for the currently selected meeting
        '
        'Modification History
        '
        'Date       By          Reason

        Dim strDataGridSQL As String
        Dim datData As DataSet = Nothing
        Dim dtTable As New DataTable
        Dim intLines As Integer = 0

        '* NB. Reversed order of surname and forenames to fit in grid

        strDataGridSQL = "SELECT mntPersonSurname + ', ' + mntPersonForenames AS " & _
                         "mtgAttendeeDisplayName, mtgAttendeeAttended, " & _
                         "mtgAttendeeApologyReceived, mtgAttendeeAbsent, " & _
                         "mtgAttendeeCopy, mtgMeetingId, mtgAttendeeId " & _
                         " FROM mtgMeetingAttendee m LEFT JOIN mntPersonnel p ON " & _
                         "m.mtgAttendeeId = p.mntPersonId " & _
                         "WHERE mtgMeetingId = " & mintCurrentMeetingId & " ORDER BY mntPersonSurname, mntPersonForenames"

        'Get data
        VelvidexUtilities.GetDataSet(datData, strDataGridSQL, SelectionType.None)

        'Populate Data Grid
        If datData.Tables.Count > 0 Then
            ' Renaming to dtData lets the table style whose MappingName is dtData take effect.
            dtTable = datData.Tables(0)
            dtTable.TableName = "dtData"
        Else
            ' When no table comes back, an empty table with the same name is bound, so the grid
            ' still shows the style's columns with no rows.
            dtTable = New DataTable
            dtTable.TableName = "dtData"
        End If

        With dtgMeetingAttendees
            'This command forces the grid to clear
            .DataSource = Nothing

            'Do not want the users to delete or add rows directly
            dtTable.DefaultView.AllowDelete = False
            ' With AllowNew off, the grid shows no append row, and the read-only name column
            ' leaves only the check boxes of existing attendees editable.
            dtTable.DefaultView.AllowNew = False

            'Attach datasource
            .DataSource = dtTable
        End With

        ' The attendee group is enabled here even when no rows were found.
        grpMeetingAttendees.Enabled = True

        'fixes strange redraw problem
        With dtgMeetingAttendees.TableStyles(0).GridColumnStyles(0)
            ' Shrinking then restoring the width leaves it unchanged, 180 stays 180, but makes the
            ' grid lay out its columns again; it needs TableStyles(0) to exist.
            .Width -= 10
            .Width += 10
        End With

        ' The cost is recomputed from the freshly loaded attendance.
        CalculateMeetingCost()

    End Function

    ''' <summary>
    ''' Runs whenever the focused cell moves in the attendee grid. Columns 5 and 6 are the hidden
    ''' meeting id and attendee id columns, so landing on 5 wraps to column 0 of the next row, and
    ''' landing on 6 goes back to column 4, the last check box, except on row 1. Every cell change
    ''' also recalculates the cost and marks the minutes modified. Any error ends the routine with
    ''' no message.
    ''' </summary>
    Private Sub AttendeesCurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtgMeetingAttendees.CurrentCellChanged
        On Error GoTo ErrHandler

        ' DataGridCell is a structure, so dgcCell is a copy; changing its fields has no effect
        ' until it is assigned back to CurrentCell, which raises this event again at the new
        ' position.
        Dim dgcCell As DataGridCell = dtgMeetingAttendees.CurrentCell
        With dgcCell
            Select Case .ColumnNumber
                Case 5
                    'end of line, move to next row
                    .ColumnNumber = 0
                    .RowNumber += 1
                    dtgMeetingAttendees.CurrentCell = dgcCell
                Case 6
                    If .RowNumber <> 1 Then
                        'end of line, move back to row above
                        .ColumnNumber = 4
                        dtgMeetingAttendees.CurrentCell = dgcCell
                    End If
            End Select
        End With

        CalculateMeetingCost()

        ' Set on any cell movement, not only when a value changes.
        mbMinutesModified = True
        Exit Sub

ErrHandler:
    End Sub

    Private Sub AttendeesClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtgMeetingAttendees.Click
    End Sub

    ''' <summary>
    ''' Same steering as the attendee grid for the updates grid, where columns 0 and 1 are the
    ''' visible date and details and columns 2 and 3 are the hidden action id and update id. Landing
    ''' on 2 wraps to the next row's date; landing on 3 goes back to details except on row 1. Errors
    ''' end the routine with no message.
    ''' </summary>
    Private Sub ActionUpdatesCurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtgActionUpdates.CurrentCellChanged
        On Error GoTo ErrHandler

        Dim dgcCell As DataGridCell = dtgActionUpdates.CurrentCell
        With dgcCell
            Select Case .ColumnNumber
                Case 2
                    'end of line, move to next row
                    .ColumnNumber = 0
                    .RowNumber += 1
                    dtgActionUpdates.CurrentCell = dgcCell
                Case 3
                    If .RowNumber <> 1 Then
                        'end of line, move back to row above
                        .ColumnNumber = 1
                        dtgActionUpdates.CurrentCell = dgcCell
                    End If
            End Select
        End With

        Exit Sub

ErrHandler:
    End Sub

    ''' <summary>
    ''' Builds the attendee grid's table style: a read-only name column, four check box columns, and
    ''' two zero-width read-only id columns. The order in which columns are added fixes the indexes
    ''' that AttendeesCurrentCellChanged steers by, and the dtData mapping name must match the name
    ''' PopulateAttendees gives its table.
    ''' </summary>
    Private Function InitialiseAttendeeDataGrid() As Boolean
        'Purpose: To set up the data grid columns for displaying attendees
        '
        'Modification History:
        '
        'Date       By          Reason
        '

        Dim dgtStyle As DataGridTableStyle
        Dim blnColumn As DataGridBoolColumn
        Dim txtColumn As DataGridTextBoxColumn

        'set up the table style
        dgtStyle = New DataGridTableStyle()
        dgtStyle.MappingName = "dtData"

        'first column
        txtColumn = New DataGridTextBoxColumn()
        With txtColumn
            .MappingName = "mtgAttendeeDisplayName"
            .Width = 180
            .HeaderText = "Attendee"
            .NullText = ""
            .ReadOnly = True
        End With
        dgtStyle.GridColumnStyles.Add(txtColumn)

        blnColumn = New DataGridBoolColumn()
        With blnColumn
            .MappingName = "mtgAttendeeAttended"
            .Width = 60
            .HeaderText = "Attended"
            ' The stored values are 0 and 1 rather than Boolean, so these settings tell the check
            ' box how to read and write them; AllowNull False keeps each box to two states.
            .FalseValue = 0
            .TrueValue = 1
            .AllowNull = False
        End With
        dgtStyle.GridColumnStyles.Add(blnColumn)

        blnColumn = New DataGridBoolColumn()
        With blnColumn
            .MappingName = "mtgAttendeeApologyReceived"
            .Width = 60
            .HeaderText = "Apology"
            .FalseValue = 0
            .TrueValue = 1
            .AllowNull = False
        End With
        dgtStyle.GridColumnStyles.Add(blnColumn)

        blnColumn = New DataGridBoolColumn()
        With blnColumn
            .MappingName = "mtgAttendeeAbsent"
            .Width = 60
            .HeaderText = "Absent"
            .FalseValue = 0
            .TrueValue = 1
            .AllowNull = False
        End With
        dgtStyle.GridColumnStyles.Add(blnColumn)

        blnColumn = New DataGridBoolColumn()
        With blnColumn
            .MappingName = "mtgAttendeeCopy"
            .Width = 60
            .HeaderText = "Copy"
            .FalseValue = 0
            .TrueValue = 1
            .AllowNull = False
        End With
        dgtStyle.GridColumnStyles.Add(blnColumn)

        'meeting id column (hidden)
        txtColumn = New DataGridTextBoxColumn()
        With txtColumn
            .MappingName = "mtgMeetingId"
            .HeaderText = ""
            ' Zero width plus an invisible edit box keeps the id bound in the row while it is
            ' neither shown nor editable.
            .Width = 0
            .ReadOnly = True
            .TextBox.Visible = False
        End With
        dgtStyle.GridColumnStyles.Add(txtColumn)

        'attendee id column (hidden)
        txtColumn = New DataGridTextBoxColumn()
        With txtColumn
            .MappingName = "mtgAttendeeID"
            .HeaderText = ""
            .Width = 0
            .ReadOnly = True
            .TextBox.Visible = False
        End With
        dgtStyle.GridColumnStyles.Add(txtColumn)

        'set up the data sources
        With dtgMeetingAttendees
            .Invalidate()
            ' Clearing the data source before replacing the styles detaches any bound table, so
            ' the grid stays empty until PopulateAttendees binds a new one.
            .DataSource = Nothing
            .TableStyles.Clear()
            .TableStyles.Add(dgtStyle)
        End With

        ' An empty message clears any error icon shown against the grid.
        erpErrorProvider.SetError(dtgMeetingAttendees, "")

    End Function

    ''' <summary>
    ''' Saves the rows of the action updates grid for the action whose id is in txtActionCode.Tag,
    ''' passing the current sequence id and the logged-on user's id to UpdateActionUpdateData and
    ''' returning its result. With a zero or empty tag, or no bound table, nothing is saved and the
    ''' function returns False, its default.
    ''' </summary>
    Private Function SaveActionUpdates() As Boolean
        'Modification history:
        '
        ' Date     By      Reason
        '

        Dim objActions As New MinutesActions
        Dim datDataGridSource As DataTable
        Dim intActionId As Integer

        intActionId = Val(txtActionCode.Tag)
        If intActionId <> 0 Then
            ' With Option Strict Off, this assignment converts the grid's data source to DataTable
            ' at run time; PopulateActionUpdates binds a DataTable and ClearActionsFields sets it
            ' to Nothing, which the next test catches.
            datDataGridSource = dtgActionUpdates.DataSource
            If Not datDataGridSource Is Nothing Then
                SaveActionUpdates = objActions.UpdateActionUpdateData(intActionId, mintCurrentSequenceId, CInt(Velvidex.VelvidexUser.UserID), datDataGridSource)
            Else
                'it is possible to reach here with no error
                'because if the user has not modified the action
                'updates, the details would not be saved, and re-populating
                'the datagrid is superfluous
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds the updates grid's table style: an editable date column, a multi-line details column
    ''' limited to 1000 characters, and two hidden id columns. Positions 2 and 3 are the hidden
    ''' columns that ActionUpdatesCurrentCellChanged steers away from, and the dtData mapping name
    ''' must match PopulateActionUpdates.
    ''' </summary>
    Private Function InitialiseActionUpdatesDataGrid() As Boolean
        'Purpose: To set up the data grid columns for displaying action updates
        '
        'Modification History:
        '
        'Date       By          Reason
        '

        Dim dgtStyle As DataGridTableStyle
        Dim txtColumn As DataGridTextBoxColumn
        Dim mtbColumn As MultiLineColumn

        dgtStyle = New DataGridTableStyle()
        dgtStyle.MappingName = "dtData"

        'date column
        txtColumn = New DataGridTextBoxColumn()
        With txtColumn
            .MappingName = "mtgActionUpdateDate"
            .Width = 100
            .HeaderText = "Date"
            .NullText = ""
            .ReadOnly = False
        End With
        dgtStyle.GridColumnStyles.Add(txtColumn)

        mtbColumn = New MultiLineColumn
        With mtbColumn
            .MappingName = "mtgActionUpdateDetails"
            .Width = 424
            .NullText = ""
            .HeaderText = "Details"
            .ReadOnly = False
            .TextBox.MaxLength = 1000
            .TextBox.WordWrap = True
            .TextBox.Multiline = True
        End With
        dgtStyle.GridColumnStyles.Add(mtbColumn)

        'id column (hidden)
        txtColumn = New DataGridTextBoxColumn()
        With txtColumn
            .MappingName = "mtgActionId"
            .HeaderText = ""
            .Width = 0
            .ReadOnly = True
            .TextBox.Visible = False
        End With
        dgtStyle.GridColumnStyles.Add(txtColumn)

        'id column (hidden)
        txtColumn = New DataGridTextBoxColumn()
        With txtColumn
            .MappingName = "mtgActionUpdateID"
            .HeaderText = ""
            .Width = 0
            .ReadOnly = True
            .TextBox.Visible = False
        End With
        dgtStyle.GridColumnStyles.Add(txtColumn)

        ' Rows of 28 pixels give the word-wrapped details column room for more than one line of
        ' text.
        dgtStyle.PreferredRowHeight = 28

        'set up the data sources
        With dtgActionUpdates
            .Invalidate()
            .DataSource = Nothing

            .TableStyles.Clear()
            .TableStyles.Add(dgtStyle)
        End With

        erpErrorProvider.SetError(dtgActionUpdates, "")

    End Function

    ''' <summary>
    ''' Loads the updates for the action id in txtActionCode.Tag, binds them under the dtData name
    ''' that InitialiseActionUpdatesDataGrid maps, and moves the current cell to the last row when
    ''' there is more than one row.
    ''' </summary>
    Private Function PopulateActionUpdates() As Boolean
        'Purpose: To populate the datagrid with the updates
        'for the action selected
        '
        'Inputs : Action Id (from the action code tag)
        '
        'Outputs: Gets action update information and populates data grid
        '
        'Modification History:
        '
        'Date       By      Reason
        Dim strDataGridSQL As String
        Dim datData As DataSet = Nothing
        Dim dtTable As New DataTable
        ' An empty tag gives 0, so a new action queries updates for action id 0.
        Dim intActionID As Integer = Val(txtActionCode.Tag)
        Dim intLines As Integer

        strDataGridSQL = "SELECT mtgActionUpdateDate, mtgActionUpdateDetails, " & _
                         "mtgActionId, mtgActionUpdateId " & _
                         " FROM mtgMeetingActionUpdate " & _
                         " WHERE mtgActionId = " & intActionID

        'Get data
        VelvidexUtilities.GetDataSet(datData, strDataGridSQL, SelectionType.None)

        'Populate Data Grid
        If datData.Tables.Count > 0 Then
            dtTable = datData.Tables(0)
            dtTable.TableName = "dtData"

            ' intLines stays 0 when no table came back, which skips the last-row move below.
            intLines = dtTable.Rows.Count

        Else
            dtTable = New DataTable
            dtTable.TableName = "dtData"
        End If

        With dtgActionUpdates
            'This command forces the grid to clear
            .DataSource = Nothing

            'Do not want the users to delete or add rows directly
            dtTable.DefaultView.AllowDelete = False
            ' Unlike the attendee grid, AllowNew is True here, so the grid shows a blank row where
            ' a new update can be typed; deleting rows is still blocked.
            dtTable.DefaultView.AllowNew = True

            'Attach datasource
            .DataSource = dtTable
        End With

        ' The grid is enabled even when the action has no updates, so the first one can be
        ' entered.
        dtgActionUpdates.Enabled = True

        'need to do this to redraw the grid correctly
        With dtgActionUpdates.TableStyles(0).GridColumnStyles(0)
            ' The width change cancels out and only makes the grid redraw its columns; it needs
            ' TableStyles(0) to exist.
            .Width -= 10
            .Width += 10
        End With

        ' With 3 rows, ActionUpdatesSelectLastRow(3) moves to row index 2, the newest loaded
        ' update; with one row the move is skipped.
        If intLines > 1 Then
            Call ActionUpdatesSelectLastRow(intLines)
        End If

    End Function

    ''' <summary>
    ''' Moves the updates grid's current cell to row intRowCount - 1, keeping its column, by copying
    ''' CurrentCell, changing the row and assigning the copy back. Errors end the routine with no
    ''' message.
    ''' </summary>
    Private Sub ActionUpdatesSelectLastRow(ByVal intRowCount As Integer)

        On Error GoTo ErrHandler

        Dim dgcCell As DataGridCell = dtgActionUpdates.CurrentCell
        With dgcCell
            .RowNumber = intRowCount - 1
            dtgActionUpdates.CurrentCell = dgcCell
        End With

        Exit Sub

ErrHandler:

    End Sub

    ''' <summary>
    ''' Fills four person combos and five reference combos, each from its named reference list; the
    ''' Clear routines test Items.Count before setting SelectedValue on some of these combos, so
    ''' they can run before this has.
    ''' </summary>
    Public Sub PopulateComboBoxes()

        VelvidexUtilities.PopulatePersonCombo _
                             (cboMinutesAttendees)

        VelvidexUtilities.PopulatePersonCombo _
                             (cboMeetingMinutesCreatedBy)

        VelvidexUtilities.PopulatePersonCombo _
                             (cboActionOwner)

        VelvidexUtilities.PopulatePersonCombo _
                             (cboDocumentAuthor)

        VelvidexUtilities.PopulateReferenceCombo _
                             (cboActionPriority, "mntHMLFactor", False)

        VelvidexUtilities.PopulateReferenceCombo _
                             (cboSequenceFrequency, "mntFrequency", False)

        VelvidexUtilities.PopulateReferenceCombo _
                             (cboActionStatus, "mntMinutesStatus", False)

        VelvidexUtilities.PopulateReferenceCombo _
                             (cboSequenceDay, "mntDays", False)

        VelvidexUtilities.PopulateReferenceCombo _
                             (cboSequenceWeekDay, "mntWeekDays", False)

    End Sub

    ''' <summary>
    ''' SetChildIndex fixes the order of the four pages in the tab control; the control starts on
    ''' the minutes page but disabled, with the task tab, the include-closed check box and the task
    ''' buttons hidden.
    ''' </summary>
    Private Sub PopulateTabStructure()

        'order of tabs on tabstrip
        tabMinutesActions.Controls.SetChildIndex(tbpMinutes, 0)
        tabMinutesActions.Controls.SetChildIndex(tbpActions, 1)
        tabMinutesActions.Controls.SetChildIndex(tbpNotes, 2)
        tabMinutesActions.Controls.SetChildIndex(tbpDocuments, 3)

        tabMinutesActions.SelectedTab = tbpMinutes
        tabMinutesActions.Enabled = False      'greyed out

        tabMinutesActions.Visible = True       'visible
        tabWelleRioTasks.Visible = False
        chkIncludeClosedTasks.Visible = False

        btnRemoveTask.Visible = False
        btnOpen.Visible = False
        btnStatus.Visible = False
        btnBack.Visible = False
        btnPrintTasks.Visible = False

    End Sub

    ''' <summary>
    ''' Only the minutes page is enabled or disabled; the other pages keep their state.
    ''' </summary>
    Public Function SetReadWriteProperty(ByVal bReadOnly As Boolean) As Boolean
        If bReadOnly Then
            tbpMinutes.Enabled = False
        Else
            tbpMinutes.Enabled = True
        End If

    End Function

    ''' <summary>
    ''' Returns False when the user cancels or a chosen save fails, telling the caller to abandon
    ''' what it was doing. It returns True when the form is read-only, when nothing is modified, or
    ''' after No or a successful save. On True all three modified flags are reset, so after No the
    ''' prompt is not shown again until the next edit.
    ''' </summary>
    Public Function CheckDetailSave() As Boolean

        On Error GoTo ErrHandler

        Dim intResponse As Integer
        CheckDetailSave = True

        ' A read-only form returns True straight away and leaves the modified flags as they are.
        If mbReadOnly Then
            Exit Function
        End If

        If CheckModifiedFlag() Then

            'Ask, are you sure ?
            intResponse = MsgBox("Do you wish to save the changes you have made to the current Meeting record ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Exclamation, "WelleRio")

            If intResponse = MsgBoxResult.Yes Then
                ' A False result from SaveItem counts as a failed save and stops the caller.
                If (SaveItem(False)) = False Then
                    CheckDetailSave = False
                    Exit Function
                End If

            ElseIf intResponse = MsgBoxResult.Cancel Then
                CheckDetailSave = False
                Exit Function
            End If
        End If

        ' Every path that reaches this point has CheckDetailSave True, since both False cases exit
        ' early.
        If CheckDetailSave Then
            mbSequenceModified = False
            mbMinutesModified = False
            mbActionsModified = False
        End If

        Exit Function
        '-----------------
ErrHandler:
        '-----------------
        VelvidexUtilities.ExceptionHandler()
    End Function

    Private Function CheckModifiedFlag() As Boolean

        CheckModifiedFlag = False
        ' True when any one of the sequence, minutes or actions flags is set.
        If mbMinutesModified = True Or mbSequenceModified = True Or mbActionsModified = True Then
            CheckModifiedFlag = True
        End If
    End Function


#Region " Modified Flag"

    'Modified detection is used to flag up whether or not you
    'should be offered the chance to save the data when you click
    'on new/remove/print etc. It is not intended to be a security feature

    Private Sub ModifiedSequenceTextFields(ByVal sender As Object, _
           ByVal e As System.EventArgs) _
           Handles txtSequenceTitle.TextChanged, _
           txtSequenceDefaultLocation.TextChanged, _
           txtSequencePurpose.TextChanged

        ' TextChanged also fires when code assigns Text, so ClearSequenceFields resets this flag
        ' after it blanks these boxes.
        mbSequenceModified = True
    End Sub
    Private Sub ModifiedSequenceDates(ByVal sender As Object, _
          ByVal e As System.EventArgs) _
          Handles dtpSequenceInitialDate.ValueChanged

        ' ValueChanged also fires when code sets the value, as ClearSequenceFields does with Now.
        mbSequenceModified = True
    End Sub
    Private Sub ModifiedSequenceCombos(ByVal sender As Object, _
          ByVal e As System.EventArgs) _
          Handles cboSequenceFrequency.SelectionChangeCommitted, _
          cboSequenceDay.SelectionChangeCommitted, _
          cboSequenceWeekDay.SelectionChangeCommitted

        ' SelectionChangeCommitted is raised only by a user's choice, so setting SelectedValue in
        ' code does not mark the sequence modified.
        mbSequenceModified = True
    End Sub

    Private Sub ModifiedMeetingTextFields(ByVal sender As Object, _
           ByVal e As System.EventArgs) _
           Handles txtMeetingCode.TextChanged, _
           txtMeetingActualLocation.TextChanged, _
           txtMeetingNotes.TextChanged

        ' The meeting code box is included, so filling or clearing it in code also sets this flag;
        ' ClearMinutesFields resets it last.
        mbMinutesModified = True
    End Sub
    Private Sub ModifiedMeetingDates(ByVal sender As Object, _
          ByVal e As System.EventArgs) _
          Handles dtpMeetingExpectedStart.ValueChanged, _
                  dtpMeetingActualStart.ValueChanged, _
                  dtpMeetingExpectedEnd.ValueChanged, _
                  dtpMeetingActualEnd.ValueChanged, _
                  dtpMeetingDate.ValueChanged

        ' Setting any of these pickers in code also marks the minutes modified.
        mbMinutesModified = True
    End Sub
    Private Sub ModifiedMeetingCombos(ByVal sender As Object, _
          ByVal e As System.EventArgs) _
          Handles cboMeetingMinutesCreatedBy.SelectionChangeCommitted

        ' Only a user's choice of creator sets the flag.
        mbMinutesModified = True
    End Sub
    Private Sub MeetingTimesValidation(ByVal sender As Object, _
          ByVal e As System.EventArgs) _
          Handles dtpMeetingExpectedStart.Validated, _
                  dtpMeetingActualStart.Validated, _
                  dtpMeetingExpectedEnd.Validated, _
                  dtpMeetingActualEnd.Validated

        ' Recomputes the cost after a time picker passes validation, so the shown cost follows the
        ' accepted times.
        CalculateMeetingCost()
    End Sub

    Private Sub MeetingTimesValidating(ByVal sender As Object, _
        ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles dtpMeetingExpectedStart.Validating, _
                dtpMeetingActualStart.Validating, _
                dtpMeetingExpectedEnd.Validating, _
                dtpMeetingActualEnd.Validating

        ' The actual pair is checked when both actual pickers are ticked, otherwise the expected
        ' pair. DateDiff(Minute, end, start) is start minus end, so it is positive when start is
        ' later: end 10:00 and start 10:30 give 30, the warning shows and end is set equal to
        ' start. Equal times give 0 and pass. e.Cancel is not set, so focus moves on after the
        ' correction.
        If dtpMeetingActualEnd.Checked And dtpMeetingActualStart.Checked Then
            If DateDiff(DateInterval.Minute, dtpMeetingActualEnd.Value, dtpMeetingActualStart.Value) > 0 Then
                MsgBox("Start time must not be after end time for meeting.", MsgBoxStyle.Exclamation, "WelleRio")
                dtpMeetingActualEnd.Value = dtpMeetingActualStart.Value
            End If
        Else
            If DateDiff(DateInterval.Minute, dtpMeetingExpectedEnd.Value, dtpMeetingExpectedStart.Value) > 0 Then
                MsgBox("Start time must not be after end time for meeting.", MsgBoxStyle.Exclamation, "WelleRio")
                dtpMeetingExpectedEnd.Value = dtpMeetingExpectedStart.Value
            End If
        End If

    End Sub

#End Region

#Region " Clear Fields"
    ''' <summary>
    ''' Resets the whole form through the four section routines, then hides the task controls,
    ''' empties both list views and disables the minutes and attendee groups.
    ''' </summary>
    Public Sub ClearControl()
        'Purpose : To clear the fields on controls
        '
        'Modification History
        '
        'Date       By          Reason

        ClearSequenceFields()
        ClearMinutesFields()
        ClearActionsFields()
        ClearDocumentsFields()

        chkIncludeClosedTasks.Visible = False
        btnRemoveTask.Visible = False
        btnOpen.Visible = False
        btnStatus.Visible = False
        btnBack.Visible = False
        btnPrintTasks.Visible = False

        lvwMinutesList.Items.Clear()
        lvwActionsList.Items.Clear()

        grpMinutesDetails.Enabled = False
        grpMeetingAttendees.Enabled = False
    End Sub

    Private Sub ClearSequenceFields()
        'Purpose : To clear the fields on controls
        '
        'Modification History
        '
        'Date       By          Reason

        txtSequenceId.Text = ""
        txtSequenceId.Tag = ""
        txtSequenceLevelName.Text = ""
        txtSequenceTitle.Text = ""
        txtSequencePurpose.Text = ""
        txtSequenceDefaultLocation.Text = ""
        ' Setting Checked True then False leaves the picker unticked with today's value
        ' underneath.
        dtpSequenceInitialDate.Value = Now()
        dtpSequenceInitialDate.Checked = True
        dtpSequenceInitialDate.Checked = False
        ' SelectedValue is set only when the combo has been filled.
        If cboSequenceFrequency.Items.Count > 0 Then
            cboSequenceFrequency.SelectedValue = 0
        End If
        If cboSequenceDay.Items.Count > 0 Then
            cboSequenceDay.SelectedValue = 0
        End If
        If cboSequenceWeekDay.Items.Count > 0 Then
            cboSequenceWeekDay.SelectedValue = 0
        End If

        'the week day is visible, the day is not
        cboSequenceDay.Visible = False
        cboSequenceDay.Enabled = False
        cboSequenceWeekDay.Visible = True
        cboSequenceWeekDay.Enabled = False

        ' Reset last, because the text and value changes above set the flag through the change
        ' handlers.
        mbSequenceModified = False

    End Sub

    Private Sub ClearMinutesFields()
        'Purpose : To clear the fields on form
        '
        'Modification History
        '
        'Date       By          Reason
        txtMeetingCode.Text = ""
        ' An empty tag makes PopulateActionsList treat the meeting as new.
        txtMeetingCode.Tag = ""
        txtMeetingActualLocation.Text = ""
        txtMeetingNotes.Text = ""
        cboMeetingMinutesCreatedBy.SelectedValue = 0
        ' Blank the dates down
        dtpMeetingDate.Value = Now
        ' The expected and actual times are built from Now run through FormatDate and parsed back
        ' with CDate.
        dtpMeetingExpectedStart.Value = CDate(VelvidexUtilities.FormatDate(Now(), 3))
        dtpMeetingExpectedEnd.Value = CDate(VelvidexUtilities.FormatDate(Now(), 3))

        ' Blank the start and end times down
        dtpMeetingActualStart.Value = CDate(VelvidexUtilities.FormatDate(Now(), 3))
        dtpMeetingActualStart.Checked = True
        dtpMeetingActualStart.Checked = False
        dtpMeetingActualEnd.Value = CDate(VelvidexUtilities.FormatDate(Now(), 3))
        dtpMeetingActualEnd.Checked = True
        dtpMeetingActualEnd.Checked = False

        ' The cost shows the form's currency symbol followed by 0.00.
        txtMeetingCost.Text = mstrCurrencySymbol & "0.00"

        cboMinutesAttendees.SelectedValue = 0

        ' Unbinding leaves the attendee grid empty until PopulateAttendees binds it again.
        dtgMeetingAttendees.DataSource = Nothing

        ' New is offered only when the form is not read-only; Remove starts disabled.
        btnMinutesNew.Enabled = Not mbReadOnly
        btnMinutesRemove.Enabled = False

        grpMinutesDetails.Enabled = False
        grpMeetingAttendees.Enabled = False

        mbMinutesModified = False

    End Sub

    Private Sub ClearActionsFields()
        'Purpose : To clear the fields on form
        '
        'Modification History
        '
        'Date       By          Reason

        txtActionCode.Text = ""
        ' An empty action tag makes SaveActionUpdates save nothing and PopulateActionUpdates query
        ' action id 0.
        txtActionCode.Tag = ""
        txtActionDetails.Text = ""
        txtActionMeetingCode.Text = ""
        txtActionMeetingCode.Tag = ""
        dtpActionCreated.Value = Now()
        dtpActionTarget.Value = Now()
        dtpActionTarget.Checked = True
        dtpActionTarget.Checked = False
        dtpActionCompletion.Value = Now()
        dtpActionCompletion.Checked = True
        dtpActionCompletion.Checked = False
        cboActionOwner.SelectedValue = 0
        cboActionStatus.SelectedValue = 0
        cboActionPriority.SelectedValue = 0


        ' With no data source, SaveActionUpdates finds Nothing and saves no updates.
        dtgActionUpdates.DataSource = Nothing


        btnActionNew.Enabled = Not mbReadOnly
        btnActionUpdate.Enabled = False
        btnActionRemove.Enabled = False

        grpActionDetails.Enabled = False

        ' Reset last, after the field changes above.
        mbActionsModified = False
    End Sub

    Private Sub ClearDocumentsFields()
        'Purpose : To clear the fields on form
        '
        'Modification History
        '
        'Date       By          Reason

        txtDocumentId.Text = ""
        txtDocumentId.Tag = ""
        txtDocumentName.Text = ""
        txtDocumentPath.Text = ""
        txtDocumentDesc.Text = ""
        txtDocumentVersion.Text = ""
        dtpDocumentDateAdded.Value = Now()
        dtpDocumentDateAdded.Checked = True
        dtpDocumentDateAdded.Checked = False
        dtpDocumentDate.Value = Now()
        dtpDocumentDate.Checked = True
        dtpDocumentDate.Checked = False

        ' SelectedValue is set only when the author combo has been filled.
        If cboDocumentAuthor.Items.Count > 0 Then
            cboDocumentAuthor.SelectedValue = 0
        End If

        ' New is offered only when the form is not read-only; Update and Remove start disabled.
        btnDocumentsNew.Enabled = Not mbReadOnly
        btnDocumentsUpdate.Enabled = False
        btnDocumentsRemove.Enabled = False

        grpDocuments.Enabled = False

    End Sub
#End Region
#Region "Check Outlook"
    Private Sub btnCheckOutlookClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckOutlook.Click
        CheckOutlook()
    End Sub
#End Region

#End Region

End Class
