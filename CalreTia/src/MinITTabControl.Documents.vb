' Event handlers for the minutes, action-task and document areas of a partial user control,
' working on the in-memory MeetingSequence and its Documents collection. Selecting a document row
' copies the matching Document into the detail fields. The new, update and remove buttons call
' SaveDocuments, which flags or edits records in the collection and then persists them with
' MeetingSequence.DocumentsUpdate. RefreshDocuments must follow, because it reloads the collection
' for mintCurrentSequenceId and rebuilds the list before the handlers reselect a row. The value
' "NEW" in the Tag of SequenceId, MeetingCode and DocumentId marks records not yet saved, and each
' handler checks that Tag to choose between adding and updating.
Option Strict Off
Option Explicit On

Partial Public Class MinITTabControl
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

#End Region

#Region " Minutes Details Event Procedures "

    '/// Handles Minutes remove click events
    Private Sub btnMinutesRemoveClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objItem As System.Windows.Forms.ListViewItem
        Dim mnuResponse As Microsoft.VisualBasic.MsgBoxResult
        Dim intItem As Integer
        Dim intItemCount As Integer
        Dim bContinue As String

        ' Adding the two MsgBoxStyle values gives a Yes/No box with a warning icon; any answer
        ' other than Yes leaves the list and data unchanged.
        mnuResponse = MsgBox("Are you sure you wish to proceed with deleting the selected item?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
        If mnuResponse = MsgBoxResult.Yes Then

            'Get selected item
            objItem = MinutesList.SelectedItems(0)
            If Not objItem Is Nothing Then
                ' The removed row's position is kept so that a neighbouring row can be reselected
                ' after the list is rebuilt.
                intItemCount = objItem.Index
                ' The row Tag holds the record id; Val gives 0 for an empty or non-numeric Tag.
                intItem = Val(objItem.Tag)

                MinutesList.Items.Remove(objItem)

            End If

            ' With Option Strict Off a nonzero integer counts as True, so a row whose id is 0 is
            ' only taken off the screen and nothing is deleted or reloaded.
            If intItem Then
                SaveMinutes(UpdateAction.Delete, intItem)
                RefreshMinutes()
            End If

            If MinutesList.Items.Count Then

                'Reselect first item in list
                If intItemCount > MinutesList.Items.Count - 1 Then
                    ' If the removed row was the last one, its old index is now past the end, so
                    ' the new last row is chosen; e.g. 3 rows with index 2 removed leaves 2 rows,
                    ' 2 > 1, so index 1 is selected.
                    MinutesList.Items(MinutesList.Items.Count - 1).Selected = True
                Else
                    ' Otherwise the row that moved up into the removed position is selected.
                    MinutesList.Items(intItemCount).Selected = True
                End If

                ' Setting Selected does not load the details, so the click handler is called
                ' directly.
                lvwMinutesListClick(MinutesList, New System.EventArgs)
                MinutesList.Focus()

            End If
        End If

    End Sub

    '/// Handles new minutes add click events
    Private Sub btnMinutesNewClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bContinue As Boolean

        ' Minutes cannot be attached until the sequence has been saved and no longer carries the
        ' "NEW" marker.
        If SequenceId.Tag = "NEW" Then
            MsgBox("Please save the new meeting sequence before adding Minutes.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)

        Else

            ClearMinutesFields()
            ClearDocumentsFields()
            DocumentsList.Items.Clear()

            ' Marks the minutes as new; btnDocumentsNewClick refuses to attach documents while
            ' this marker is set.
            MeetingCode.Tag = "NEW"

            MinutesDetails.Enabled = True
            mbMinutesModified = True

        End If
    End Sub

    '/// Handles assign task events
    Private Sub btnAssignActionTaskClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objTask As Task
        Dim strMessage As String
        Dim strOwner As String
        Dim strTitle As String
        Dim strActionDetails As String

        ' Any runtime error from here on jumps to CatchAllErrors, which restores the cursor and
        ' reports the failure.
        On Error GoTo CatchAllErrors

        objTask = New Task

        ' The four checks run in order, and each one focuses the offending control and exits
        ' before anything is saved or sent.
        If ActionCode.Text = "" Then
            MsgBox("Please enter the reference code for the action before assigning task.", MsgBoxStyle.Information, SETTINGS.MsgCaption)
            ActionCode.Focus()
            Exit Sub
        End If

        ' Val of an empty or missing SelectedValue is 0, which here means no person has been
        ' chosen.
        If Val(ActionOwner.SelectedValue) = 0 Then
            MsgBox("Please select a person to assign the action to.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            ActionOwner.Focus()
            Exit Sub
        End If

        If txtActionDetails.Text = "" Then
            MsgBox("Please enter a description for the action before assigning this task.", MsgBoxStyle.Information, SETTINGS.MsgCaption)
            txtActionDetails.Focus()
            Exit Sub
        End If

        ' An unchecked picker means no target date was given, even though the picker still shows a
        ' value.
        If Not ActionTarget.Checked Then
            MsgBox("Please enter a target date for the action before assigning this task.", MsgBoxStyle.Information, SETTINGS.MsgCaption)
            ActionTarget.Focus()
            Exit Sub
        End If

        ' The action update handler runs first, so the action's current field values are saved
        ' before the task and email are built from them.
        btnActionUpdateClick(ActionUpdate, New System.EventArgs)

        AssignActionTask.Focus()
        Cursor.Current = Cursors.WaitCursor

        'Assign the current task
        strTitle = "Meeting Action Assignment"
        ' The owner's id is taken before the task is updated and is later used as the email
        ' recipient.
        strOwner = ActionOwner.SelectedValue.ToString

        ' The greeting is the second comma-separated piece of the owner's display text, trimmed;
        ' e.g. "Surname, First" gives "First".
        strMessage = Trim(GET_STRING_PIECE.Invoke(ActionOwner.Text, 2, ",")) & _
            vbCrLf & vbCrLf & "Please note, the following action was assigned to you at the " & _
            SequenceTitle.Text & " (" & SequenceLevelName.Text & "):" & vbCrLf & vbCrLf & _
            "- Action reference: " & ActionCode.Text & vbCrLf & "- Action required: " & _
            FORMAT_SINGLE_LINE_DISPLAY.Invoke(txtActionDetails.Text) & vbCrLf & "- Target completion date: " & FORMAT_DATE.Invoke(ActionTarget.Value, 0) & _
            vbCrLf & "- Priority: " & ActionPriority.Text & vbCrLf & vbCrLf & "If you could provide an update before the next meeting it would be much appreciated." & vbCrLf & vbCrLf & "Thank you." & vbCrLf

        ' This single-line summary is stored as the task details, while the longer text above goes
        ' only into the email.
        strActionDetails = "Ref: " & ActionCode.Text & " (" & SequenceLevelName.Text & "): " & FORMAT_SINGLE_LINE_DISPLAY.Invoke(txtActionDetails.Text)

        With objTask

            .AssignedBy = GET_USER.Invoke().UserID

            .AssignedDate = Today
            .AssociatedType = "MTG"
            ' The task is linked to the sequence through AssociatedID and to the meeting and
            ' action through the two Tag ids below.
            .AssociatedID = SequenceId.Text

            .PersonId = ActionOwner.SelectedValue
            .TableType = "A"
            .TableItemID = Val(ActionMeetingCode.Tag)
            .ChildTableItemID = Val(ActionCode.Tag)

            .TargetDate = ActionTarget.Text
            .TaskDetails = strActionDetails

            ' Only the first character of the priority text is stored.
            .TaskPriority = Strings.Left(ActionPriority.Text, 1)
            .TaskType = 19
            .TaskCompleted = False

            ' The status is stored as the position of the selected list entry, not as its text.
            .TaskStatus = ActionStatus.SelectedIndex
            .TaskModifiedBy = GET_USER.Invoke().UserID
            .TaskAdded = True

            ' The email is sent only when Update reports success.
            If Not .Update(True) Then
                MsgBox("An error has occurred assigning the current task.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                Exit Sub
            Else

                MsgBox("Meeting Action review details assigned.", MsgBoxStyle.Information, SETTINGS.MsgCaption)

                Me.Refresh()

                'Send an email alert on the reponsibilty assignment
                SEND_EMAIL.Invoke(strOwner, strTitle, strMessage)

            End If

        End With

        ' Restores the normal cursor on the success path; the error path at CatchAllErrors does
        ' the same.
        Cursor.Current = Cursors.Default

        Exit Sub

CatchAllErrors:

        Cursor.Current = Cursors.Default
        MsgBox("An error has occurred assigning the current task.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)

    End Sub

    '/// Handles Documents list click events
    Private Sub lvwDocumentsClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bFound As Boolean = False
        Dim objItem As System.Windows.Forms.ListViewItem
        Dim colDocuments As Collection
        Dim objDoc As Document

        On Error GoTo CatchAllErrors

        ' Without a selection there is nothing to load, so the current field contents are left as
        ' they are.
        If DocumentsList.SelectedItems.Count = 0 Then Exit Sub
        objItem = DocumentsList.SelectedItems(0)
        colDocuments = MeetingSequence.Documents

        ' Linear search of the loaded documents for the one whose DocumentId equals the row Tag.
        For Each objDoc In colDocuments

            If objDoc.DocumentId = Val(objItem.Tag) Then

                With objDoc

                    'Get the current Document properties
                    DocumentId.Tag = .DocumentId.ToString

                    DocumentDesc.Text = .DocumentDesc.ToString
                    DocumentName.Text = .DocumentName.ToString
                    DocumentPath.Text = .DocumentPath.ToString

                    ' Moving the caret to the end keeps the tail of a long name or path in view.
                    DocumentName.SelectionStart = Len(DocumentName.Text)
                    DocumentPath.SelectionStart = Len(DocumentPath.Text)

                    'Do not fill the date with todays date if not present
                    If FORMAT_DATE.Invoke(.DocumentDateAdded, 0) <> "" Then
                        DocumentDateAdded.Text = FORMAT_DATE.Invoke(.DocumentDateAdded, 0)
                        DocumentDateAdded.Checked = True

                    Else
                        ' With no stored date the picker is given today's value and left
                        ' unchecked, and SaveDocuments reads the unchecked state back as no date.
                        DocumentDateAdded.Value = Now()
                        DocumentDateAdded.Checked = True
                        DocumentDateAdded.Checked = False

                    End If

                    'Do not fill the date with todays date if not present
                    If FORMAT_DATE.Invoke(.DocumentDate, 0) <> "" Then
                        DocumentDate.Text = FORMAT_DATE.Invoke(.DocumentDate, 0)
                        DocumentDate.Checked = True

                    Else
                        DocumentDate.Value = Now()
                        DocumentDate.Checked = True
                        DocumentDate.Checked = False

                    End If

                    ' The author is selected by matching its id, as a string, against the combo's
                    ' values.
                    DocumentAuthor.SelectedValue = .DocumentAuthor.ToString
                    DocumentVersion.Text = .DocumentVersion.ToString

                End With

            End If
        Next

        'If not in read only the unlock the form
        If Not GET_READ_ONLY.Invoke() Then

            DocumentsNew.Enabled = True
            DocumentsUpdate.Enabled = True
            DocumentsRemove.Enabled = True
            DocumentsDetails.Enabled = True

        End If

        Exit Sub

' Errors while loading the details end the handler silently.
CatchAllErrors:

    End Sub

    '/// Saves current Documents item
    Private Function SaveDocuments(ByVal Action As UpdateAction, Optional ByVal intItemId As Integer = 0) As Boolean
        Dim bFound As Boolean
        Dim objDocument As Document
        Dim objDoc As Document

        'Store it do not save if no sequence exists
        On Error GoTo CatchAllErrors

        ' The sequence shown on screen must be the one loaded into mintCurrentSequenceId;
        ' otherwise the save is refused with no change.
        If mintCurrentSequenceId = 0 Or mintCurrentSequenceId <> Val(SequenceId.Text) Then
            MsgBox("An error has occurred in updating this item - identity mismatch.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            Return False

        End If

        If Action = UpdateAction.Delete Then

            ' A delete only sets DocumentDeleted on the matching record, and DocumentsUpdate below
            ' persists it; an unknown id leaves bFound False and skips the database call.
            For Each objDoc In MeetingSequence.Documents

                With objDoc

                    If intItemId = .DocumentId Then
                        .DocumentDeleted = True
                        bFound = True

                    End If
                End With
            Next

        Else

            If Action = UpdateAction.Add Then

                'Create new document record
                objDocument = New Document
                ' An added record always counts as found.
                bFound = True

            Else

                'Modify existing document record
                For Each objDocument In MeetingSequence.Documents

                    If objDocument.DocumentId = intItemId Then
                        bFound = True
                        Exit For

                    End If

                Next

            End If

            'If document record found the update information on current record
            If bFound Then

                With objDocument

                    ' The record is tied to the current sequence and meeting ids held by the
                    ' control.
                    .MeetingSequenceId = mintCurrentSequenceId
                    .MeetingId = mintCurrentMeetingId

                    .DocumentName = DocumentName.Text
                    .DocumentDesc = DocumentDesc.Text
                    .DocumentPath = DocumentPath.Text
                    .DocumentAuthor = DocumentAuthor.SelectedValue
                    .DocumentVersion = DocumentVersion.Text

                    ' An unchecked picker stores Date.MinValue, which means no date; IIf evaluates
                    ' both branches before choosing one.
                    .DocumentDateAdded = IIf(DocumentDateAdded.Checked, DocumentDateAdded.Text, Date.MinValue)
                    .DocumentDate = IIf(DocumentDate.Checked, DocumentDate.Text, Date.MinValue)

                    .DocumentModifiedBy = GET_USER.Invoke().UserID
                    .DocumentModified = True

                    If Action = UpdateAction.Add Then
                        .DocumentAdded = True
                        ' Only new records are appended to the collection; edited records are
                        ' already in it.
                        MeetingSequence.Documents.Add(objDocument)

                    End If

                End With

            End If

        End If


        If bFound Then

            'Update the database
            Dim success = MeetingSequence.DocumentsUpdate()

            If success = True Then

            Else
                MsgBox("An error has occurred during the update of the database.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)

            End If

            Return success
        End If

        ' When nothing was found the function ends here and returns the default False.
        Exit Function

CatchAllErrors:
        ' The error path returns False and passes the error to ExceptionHandler before telling the
        ' user.
        SaveDocuments = False
        ExceptionHandler()

        MsgBox("An error has occurred during database update.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)

    End Function

    '/// Handles refresh calls of fields and related listviews
    Private Function RefreshDocuments() As Boolean

        'Clear down the fields 
        ClearDocumentsFields()

        'Re-populate the main data members
        MeetingSequence.RetrieveDocuments(mintCurrentSequenceId)

        'Repopulate the document listview
        PopulateDocumentsList()

    End Function

    '/// Handles Documents remove click events
    Private Sub btnDocumentsRemoveClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objItem As System.Windows.Forms.ListViewItem
        Dim mnuResponse As Microsoft.VisualBasic.MsgBoxResult
        Dim intItem As Integer
        Dim intItemCount As Integer
        Dim bContinue As String

        mnuResponse = MsgBox("Are you sure you wish to proceed with deleting the selected item?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
        If mnuResponse = MsgBoxResult.Yes Then

            'Get selected item
            If DocumentsList.SelectedItems.Count = 0 Then Exit Sub
            objItem = DocumentsList.SelectedItems(0)
            If Not objItem Is Nothing Then
                ' Keeps the removed row's position for reselection, in the same way as the minutes
                ' remove handler.
                intItemCount = objItem.Index
                intItem = Val(objItem.Tag)

                DocumentsList.Items.Remove(objItem)

            End If

            ' A row whose id is 0 is only removed from the view.
            If intItem Then
                SaveDocuments(UpdateAction.Delete, intItem)
                RefreshDocuments()
            End If

            If DocumentsList.Items.Count Then

                'Reselect first item in list
                If intItemCount > DocumentsList.Items.Count - 1 Then
                    DocumentsList.Items(DocumentsList.Items.Count - 1).Selected = True
                Else
                    DocumentsList.Items(intItemCount).Selected = True
                End If

                ' The details of the newly selected row are loaded.
                lvwDocumentsClick(DocumentsList, New System.EventArgs)
                DocumentsList.Focus()

            End If
        End If

    End Sub

    '/// Handles document update click events
    Private Sub btnDocumentsUpdateClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objItem As System.Windows.Forms.ListViewItem
        Dim strItem As String
        Dim intHighItem As Integer
        Dim bNewDocument As Boolean

        intHighItem = 0
        bNewDocument = False

        'Check for valid document source selection
        If DocumentName.Text = "" Then
            MsgBox("Please select a document to add using the file selection facility.", MsgBoxStyle.Information, SETTINGS.MsgCaption)
            Exit Sub

        End If

        ' The "NEW" Tag is set by btnDocumentsNewClick; any other Tag is the id of the existing
        ' record.
        If DocumentId.Tag = "NEW" Then
            bNewDocument = True
        Else
            strItem = DocumentId.Tag
        End If

        If bNewDocument Then
            SaveDocuments(UpdateAction.Add)
        Else
            SaveDocuments(UpdateAction.Update, Val(strItem))

        End If

        ' The list is rebuilt from the database, so the saved row must be found again by its id.
        RefreshDocuments()

        If bNewDocument Then

            'Get highest item tag
            For Each objItem In DocumentsList.Items
                ' The new record is taken to be the one with the highest id; e.g. Tags 4, 7 and 12
                ' select the row tagged 12.
                If Val(objItem.Tag) > intHighItem Then
                    intHighItem = Val(objItem.Tag)

                End If
            Next

            'Reselect inserted item in list
            For Each objItem In DocumentsList.Items
                If Val(objItem.Tag) = intHighItem Then
                    objItem.Selected = True
                    objItem.EnsureVisible()
                    lvwDocumentsClick(DocumentsList, New System.EventArgs)
                    DocumentsList.Focus()
                    Exit For

                End If
            Next

        Else

            'Reselect inserted item in list
            For Each objItem In DocumentsList.Items
                ' An existing record is found again by comparing the row Tag with the saved id
                ' string.
                If objItem.Tag = strItem Then
                    objItem.Selected = True
                    objItem.EnsureVisible()
                    lvwDocumentsClick(DocumentsList, New System.EventArgs)
                    DocumentsList.Focus()
                    Exit For

                End If
            Next

        End If

        ' The remove button is enabled once a saved row is selected.
        If Not DocumentsRemove.Enabled Then DocumentsRemove.Enabled = True

    End Sub

    '/// Opens the file selection dialogue
    Private Function OpenFileDocument() As Boolean
        Dim strFilename As String
        Dim dlgOpen As OpenFileDialog
        Dim intterChar As Integer
        Dim i As Integer
        Dim intLastPosition As Integer
        Dim strDocumentName As String
        Dim strDocumentPath As String

        'Get file selection control
        dlgOpen = New OpenFileDialog

        'Set dialogue opening defaults
        dlgOpen.InitialDirectory = "c:\My Documents"
        dlgOpen.Title = " Documents"
        dlgOpen.Filter = "Excel Spreadsheets (*.xls)|*.xls|" & _
        "PowerPoint Presentations(*.ppt)|*.ppt|" & _
        "Project Documents (*.mpp)|*.mpp|" & _
        "Word Documents (*.doc)|*.doc|All files (*.*)|*.*"

        ' FilterIndex counts from 1, so 5 picks the fifth entry, "All files".
        dlgOpen.FilterIndex = 5
        ' The working directory is restored after the dialog closes.
        dlgOpen.RestoreDirectory = True

        'Open the file selection
        If dlgOpen.ShowDialog = DialogResult.OK Then
            strFilename = dlgOpen.FileName

        Else
            ' A cancelled dialog leaves the name and path fields unchanged.
            Return False

        End If

        'If a file has been selected
        If strFilename <> "" Then

            'Parse out file name and path
            intLastPosition = 0

            ' Finds the 1-based position of the last backslash in the full path.
            For intterChar = 1 To strFilename.Length

                If Mid(strFilename, intterChar, 1) = "\" Then
                    intLastPosition = intterChar

                End If

            Next

            If intLastPosition Then
                ' Splits the path after that backslash, keeping it on the path; e.g. "C:\a\b.doc"
                ' has its last "\" at position 5, giving the name "b.doc" and the path "C:\a\".
                strDocumentName = Mid$(strFilename, intLastPosition + 1, strFilename.Length - intLastPosition)
                strDocumentPath = Strings.Left(strFilename, intLastPosition)

            Else
                ' With no backslash the whole string is the name and the path is empty.
                strDocumentName = strFilename
                strDocumentPath = ""

            End If

            'Update the currently selected details
            DocumentName.Text = strDocumentName
            DocumentPath.Text = strDocumentPath

            DocumentName.SelectionStart = Len(DocumentName.Text)
            DocumentPath.SelectionStart = Len(DocumentPath.Text)

        End If

    End Function

    '/// Handles new document click events
    Private Sub btnDocumentsNewClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bContinue As Boolean

        ' Documents can be attached only to a meeting that has been saved; "NEW" or an id of 0
        ' means none has been.
        If MeetingCode.Tag = "NEW" Or Val(MeetingCode.Tag) = 0 Then
            MsgBox("Please select a meeting before associating documents.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            Exit Sub
        Else

            ClearDocumentsFields()

            ' Tells btnDocumentsUpdateClick to add a record rather than update one.
            DocumentId.Tag = "NEW"

            DocumentsUpdate.Enabled = True
            DocumentsDetails.Enabled = True

            'Automatically activate the file selection dialogue
            OpenFileDocument()

        End If

    End Sub

    '/// Handles find document click events
    Private Sub btnFindDocumentClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Picking a file replaces only the name and path fields; nothing is saved until the update
        ' button is pressed.
        OpenFileDocument()
    End Sub

    '/// Handles Documents listview column click events
    Private Sub lvwDocumentsColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Dim bAttributeSort As Boolean
        bAttributeSort = False

        'Only sort on these attributes
        If e.Column = 4 Or e.Column = 5 Then
            bAttributeSort = True
        End If

        COLUMN_CLICK.Invoke(DocumentsList, e.Column, bAttributeSort, 0)
    End Sub

    '/// Handles Documents listview selection change events
    Private Sub lvwDocumentsSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If DocumentsList.SelectedItems.Count = 0 Then
            ClearDocumentsFields()

        End If

    End Sub

    '/// Handles Documents listview double click events
    Private Sub lvwDocumentsDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objItem As System.Windows.Forms.ListViewItem
        Dim strFilename As String

        'Open the actual selected document
        objItem = DocumentsList.SelectedItems(0)

        'Recreate the full path name
        strFilename = objItem.SubItems(7).Text
        ' Adds a separator only when the stored path lacks one; paths from OpenFileDocument
        ' already end in "\".
        If Not strFilename.EndsWith("\") Then strFilename += "\"
        strFilename += objItem.SubItems(0).Text

        'Start the document using shell execute
        Try
            ' Process.Start opens the file with the application the system associates with it.
            System.Diagnostics.Process.Start(strFilename)

        Catch
            ' Err.Description still holds the exception message inside this Catch block.
            MsgBox("Could not open selected document. " & Err.Description, MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)

        End Try

    End Sub


#Region "Tab Control Events"

    '/// Handles Minutes tab selection change events
    Private Sub tabMinutesActionsTabChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bMinutesActive As Boolean

        bMinutesActive = False

        'Determine which tab is currently active
        Select Case TabControl.SelectedIndex
            ' Tabs 0 and 2 turn the main save on, tabs 1 and 3 turn it off, and any other index
            ' also turns it off.
            Case 0, 2
                bMinutesActive = True

            Case 1, 3
                bMinutesActive = False

        End Select

        'Adust priviledges accordingley
        SET_MAIN_SAVE_STATE.Invoke(bMinutesActive)

    End Sub

#End Region

#End Region

End Class
