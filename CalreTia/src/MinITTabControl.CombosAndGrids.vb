' Saves and reloads the meeting record shown on this tab control, and sets up its lookup combos
' and data grids. SaveItem checks the sequence title and meeting code, saves the sequence and,
' where needed, the current minutes, then reselects the minutes in MinutesList, clears every field
' group, reloads the sequence and calls Reset. Check asks whether to save pending edits before the
' caller moves on, and reads the same three modified flags as SaveItem to see whether that save
' went through. The two grid initialisers build DataGrid table styles mapped to a table named
' dtData, so the data bound to these grids later must carry that table name for the column styles
' to apply.
Partial Public Class MinITTabControl
  Inherits System.Windows.Forms.UserControl

  '*******************************************************************************************
  'Description:   Save the current meeting, sequence and action details 
  'Parameters:    None 
  'Returns:       Nothing
  '*******************************************************************************************
  Public Sub SaveItem()
    On Error GoTo ErrHandler

    Dim lbCommit As Boolean
    Dim liMaxId As Integer
    Dim loListItem As System.Windows.Forms.ListViewItem

    ' With no flag set nothing is saved, but the code still reselects the list entry and reloads
    ' the fields below.
    If mbMinutesModified Or mbSequenceModified Or mbActionsModified Then
      ' A sequence title is required for any change, including edits only to minutes or actions.
      If Me.SequenceTitle.Text = "" Then
        MsgBox("Please enter a title for the meeting sequence.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, SETTINGS.MsgCaption)
        Me.SequenceTitle.Focus()
        ' Jumping to ExitHandler skips the reselection and clearing below, so the entered values
        ' stay on screen for correction.
        GoTo ExitHandler
      End If
      If mbMinutesModified Then
        ' A reference code is needed only when the minutes themselves changed, so an edit to the
        ' sequence alone can save without one.
        If Me.MeetingCode.Text = "" Then
          MsgBox("Please enter a reference code for the minutes.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, SETTINGS.MsgCaption)
          Me.MeetingCode.Focus()
          GoTo ExitHandler
        End If
      End If

      System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor()

      ' The sequence is saved first, even when only the minutes or actions changed.
      SaveSequence()
      If mbMinutesModified Then
        ' Minutes are written only for a new record, marked by the "NEW" tag, or when an existing
        ' entry is selected. Otherwise lbCommit stays False and no confirmation is shown.
        If Me.MeetingCode.Tag = "NEW" Or Me.MinutesList.SelectedItems.Count > 0 Then
          lbCommit = UpdateCurrentMinute()
        End If
      End If

      If lbCommit Then
        MsgBox("Meeting Minutes have been saved.", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, SETTINGS.MsgCaption)
      End If
    End If

    ' Val("NEW") is 0, so a newly created minute and an unset tag both take this branch. It
    ' selects the entry with the highest numeric tag: for tags 3, 7 and 5, entry 7 is selected.
    ' liMaxId starts at 0, so an empty list selects nothing.
    If Val(Me.MeetingCode.Tag) = 0 Then
      For Each loListItem In Me.MinutesList.Items
        If Val(loListItem.Tag) > liMaxId Then
          liMaxId = Val(loListItem.Tag)
        End If
      Next
      For Each loListItem In Me.MinutesList.Items
        If Val(loListItem.Tag) = liMaxId Then
          loListItem.Selected = True
          loListItem.EnsureVisible()
          ForceMinutesListClick()
          Me.MinutesList.Focus()
          Exit For
        End If
      Next
    Else
      ' An existing minute is found again by its numeric id, so the same row stays selected after
      ' the save.
      For Each loListItem In Me.MinutesList.Items
        If Val(loListItem.Tag) = Val(Me.MeetingCode.Tag) Then
          loListItem.Selected = True
          loListItem.EnsureVisible()
          ForceMinutesListClick()
          Me.MinutesList.Focus()
          Exit For
        End If
      Next
    End If

    ' All four field groups are cleared before PopulateMeetingSequence reloads them, so no value
    ' from the edited record is left behind.
    ClearActionsFields()
    ClearDocumentsFields()
    ClearMinutesFields()
    ClearSequenceFields()

    PopulateMeetingSequence()
    ' The tree node caption is copied from SequenceTitle before Reset, so a renamed sequence shows
    ' its new title in the tree.
    If Not Me.TreeView Is Nothing Then Me.TreeView.SelectedNode.Text = Me.SequenceTitle.Text
    Reset()

ExitHandler:
    Exit Sub

ErrHandler:
    ' Any runtime error goes to ExceptionHandler, and the remaining steps of the save are skipped.
    ExceptionHandler()
  End Sub

  '*******************************************************************************************
  'Description:   Check if the current discussion, minutes or action log is new or has been edited. 
  'Parameters:    None 
  'Returns:       False if the user cancels, otherwise True
  '*******************************************************************************************
  Public Function Check() As Boolean
    On Error GoTo ErrHandler

    Dim liResponse As Integer

    ' Starts as True, so when no changes are pending the caller continues and Reset runs.
    Check = True
    If mbMinutesModified Or mbSequenceModified Or mbActionsModified Then
      liResponse = MsgBox("Do you wish to save the changes you have made to the current Meeting record ?", MsgBoxStyle.OKCancel + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Critical + MsgBoxStyle.Question, SETTINGS.MsgCaption)
      Select Case liResponse
        Case MsgBoxResult.Yes
          SaveItem()
          ' SaveItem returns nothing, so the flags show whether it finished. If they are still
          ' set, for example because the title was blank, the caller is stopped.
          If mbMinutesModified Or mbSequenceModified Or mbActionsModified Then Check = False
        Case MsgBoxResult.Cancel
          ' Cancel, or a save that stopped with changes pending, returns False. Any other answer
          ' lets Reset run and the caller continue.
          Check = False
      End Select
    End If
    If Check Then Reset()
    Exit Function

ErrHandler:
    ExceptionHandler()
  End Function

  '*******************************************************************************************
  'Description:   populated the combo boxes on all tab pages 
  'Parameters:    None 
  'Returns:       Nothing
  '*******************************************************************************************
  Public Sub PopulateComboBoxes()
    With Me.tabMinutesActions
      ' The four person combos are all filled by the same routine. Each reference combo is tied to
      ' its own lookup key, for example priority from "mntHMLFactor".
      PopulatePersonCombo(Me.MinutesAttendees)
      PopulatePersonCombo(Me.MeetingMinutesCreatedBy)
      PopulatePersonCombo(Me.ActionOwner)
      PopulatePersonCombo(Me.DocumentAuthor)
      PopulateReferenceCombo(Me.ActionPriority, "mntHMLFactor", False)
      PopulateReferenceCombo(Me.SequenceFrequency, "mntFrequency", False)
      PopulateReferenceCombo(Me.ActionStatus, "mntMinutesStatus", False)
      PopulateReferenceCombo(Me.SequenceDay, "mntDays", False)
      PopulateReferenceCombo(Me.SequenceWeekDay, "mntWeekDays", False)
    End With
  End Sub

  '*******************************************************************************************
  'Description:  Initialise the Attendee Data grid
  'Parameters:    
  'Returns:       True or False
  '*******************************************************************************************
  Private Function InitialiseAttendeeDataGrid() As Boolean
    Dim loTableStyle As System.Windows.Forms.DataGridTableStyle
    Dim loTextColumn As System.Windows.Forms.DataGridTextBoxColumn
    Dim loBoolColumn As System.Windows.Forms.DataGridBoolColumn

    loTableStyle = New System.Windows.Forms.DataGridTableStyle
    ' A DataGrid applies a table style only when its MappingName matches the name of the bound
    ' table, so the source table must be named dtData.
    loTableStyle.MappingName = "dtData"

    loTextColumn = New System.Windows.Forms.DataGridTextBoxColumn
    With loTextColumn
      .MappingName = "mtgAttendeeDisplayName"
      .Width = 180
      .HeaderText = "Attendee"
      .NullText = ""
      .ReadOnly = True
    End With
    loTableStyle.GridColumnStyles.Add(loTextColumn)

    ' Stored 0 and 1 values are shown as check boxes. AllowNull False keeps each box to two states
    ' instead of three.
    loBoolColumn = New System.Windows.Forms.DataGridBoolColumn
    With loBoolColumn
      .MappingName = "mtgAttendeeAttended"
      .Width = 60
      .HeaderText = "Attended"
      .FalseValue = 0
      .TrueValue = 1
      .AllowNull = False
    End With
    loTableStyle.GridColumnStyles.Add(loBoolColumn)

    loBoolColumn = New System.Windows.Forms.DataGridBoolColumn
    With loBoolColumn
      .MappingName = "mtgAttendeeApologyReceived"
      .Width = 60
      .HeaderText = "Apology"
      .FalseValue = 0
      .TrueValue = 1
      .AllowNull = False
    End With
    loTableStyle.GridColumnStyles.Add(loBoolColumn)

    loBoolColumn = New System.Windows.Forms.DataGridBoolColumn
    With loBoolColumn
      .MappingName = "mtgAttendeeAbsent"
      .Width = 60
      .HeaderText = "Absent"
      .FalseValue = 0
      .TrueValue = 1
      .AllowNull = False
    End With
    loTableStyle.GridColumnStyles.Add(loBoolColumn)

    loBoolColumn = New System.Windows.Forms.DataGridBoolColumn
    With loBoolColumn
      .MappingName = "mtgAttendeeCopy"
      .Width = 60
      .HeaderText = "Copy"
      .FalseValue = 0
      .TrueValue = 1
      .AllowNull = False
    End With
    loTableStyle.GridColumnStyles.Add(loBoolColumn)

    loTextColumn = New System.Windows.Forms.DataGridTextBoxColumn
    With loTextColumn
      ' Zero-width, read-only columns keep the meeting and attendee ids in the style without
      ' showing them to the user.
      .MappingName = "mtgMeetingId"
      .HeaderText = ""
      .Width = 0
      .ReadOnly = True
      .TextBox.Visible = False
    End With
    loTableStyle.GridColumnStyles.Add(loTextColumn)

    loTextColumn = New System.Windows.Forms.DataGridTextBoxColumn
    With loTextColumn
      .MappingName = "mtgAttendeeID"
      .HeaderText = ""
      .Width = 0
      .ReadOnly = True
      .TextBox.Visible = False
    End With
    loTableStyle.GridColumnStyles.Add(loTextColumn)

    With Me.MeetingAttendees
      .Invalidate()
      ' The DataSource is cleared before the styles are swapped, so callers must bind data again
      ' after this method runs.
      .DataSource = Nothing
      .TableStyles.Clear()   'remove the existing style, otherwise the new one is added to existing one
      .TableStyles.Add(loTableStyle)
    End With

  End Function

  '*******************************************************************************************
  'Description:  Initialise the Actions Updates Data grid
  'Parameters:    
  'Returns:       True or False
  '*******************************************************************************************
  Private Function InitialiseActionUpdatesDataGrid() As Boolean
    Dim loTableStyle As System.Windows.Forms.DataGridTableStyle
    Dim loTextColumn As System.Windows.Forms.DataGridTextBoxColumn
    Dim loTextArea As MultiLineColumn

    loTableStyle = New System.Windows.Forms.DataGridTableStyle
    loTableStyle.MappingName = "dtData"

    loTextColumn = New System.Windows.Forms.DataGridTextBoxColumn
    With loTextColumn
      .MappingName = "mtgActionUpdateDate"
      .Width = 100
      .HeaderText = "Date"
      .NullText = ""
      .ReadOnly = False
    End With
    loTableStyle.GridColumnStyles.Add(loTextColumn)

    ' Details uses MultiLineColumn, with a wrapping text box capped at 1000 characters, so longer
    ' update text can be typed in the cell.
    loTextArea = New MultiLineColumn
    With loTextArea
      .MappingName = "mtgActionUpdateDetails"
      .Width = 424
      .NullText = ""
      .HeaderText = "Details"
      .ReadOnly = False
      .TextBox.MaxLength = 1000
      .TextBox.WordWrap = True
      .TextBox.Multiline = True
    End With
    loTableStyle.GridColumnStyles.Add(loTextArea)

    loTextColumn = New System.Windows.Forms.DataGridTextBoxColumn
    With loTextColumn
      ' As in the attendee grid, the action and update ids are held in hidden zero-width columns.
      .MappingName = "mtgActionId"
      .HeaderText = ""
      .Width = 0
      .ReadOnly = True
      .TextBox.Visible = False
    End With
    loTableStyle.GridColumnStyles.Add(loTextColumn)

    loTextColumn = New System.Windows.Forms.DataGridTextBoxColumn
    With loTextColumn
      .MappingName = "mtgActionUpdateID"
      .HeaderText = ""
      .Width = 0
      .ReadOnly = True
      .TextBox.Visible = False
    End With
    loTableStyle.GridColumnStyles.Add(loTextColumn)

    ' A taller preferred row height gives the multi-line details cell room to show its wrapped
    ' text.
    loTableStyle.PreferredRowHeight = 28

    With Me.ActionUpdates
      .Invalidate()
      ' Same reset as the attendee grid: the grid is unbound and its old style replaced, so data
      ' must be rebound afterwards.
      .DataSource = Nothing
      .TableStyles.Clear()   'remove the existing style, otherwise the new one is added to existing one
      .TableStyles.Add(loTableStyle)
    End With

  End Function

End Class
