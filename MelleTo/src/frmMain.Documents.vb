' Manages the documents attached to the current meeting on the main form. A list view shows the
' documents, clicking one loads its fields into the edit controls, and the New, Update and Remove
' buttons write changes back through SaveDocuments. SaveDocuments flags Document objects in
' MeetingSequence.Documents as added, modified or deleted and then calls DocumentsUpdate.
' RefreshDocuments reloads the sequence and rebuilds the list, after which callers reselect an
' item and re-run the click handler to reload the fields. Each list item's Tag holds its
' DocumentId as text, and txtDocumentId.Tag holds either that id or "NEW", which decides whether
' an update adds or changes a record.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Global Declarations "

#End Region

#Region " Documents "

    ''' <summary>
    ''' Loads the selected document into the edit fields by scanning the whole Documents collection
    ''' for the id in the item's Tag, then enables editing unless the form is read-only.
    ''' </summary>
    Private Sub lvwDocumentsClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwDocuments.Click

        Dim intTemp As Integer = 0
        Dim objDocument As CalreTia.Document

        On Error GoTo lvwDocumentsClick_Error

        ' With nothing selected the fields and buttons are left exactly as they were.
        If lvwDocuments.SelectedItems.Count = 0 Then Exit Sub

        With lvwDocuments.SelectedItems(0)
            For Each objDocument In MeetingSequence.Documents

                ' Val turns the Tag text back into a number, so Tag "12" matches DocumentId 12;
                ' the loop does not stop at a match, so if an id appeared twice the last match
                ' would fill the fields.
                If objDocument.DocumentId = Val(.Tag) Then
                    With objDocument
                        ' The id goes into the Tag rather than the Text, and
                        ' btnDocumentsUpdateClick reads it back from there as the record to
                        ' update.
                        Me.txtDocumentId.Tag = .DocumentId.ToString
                        Me.txtDocumentDesc.Text = .DocumentDesc.ToString
                        Me.txtDocumentName.Text = .DocumentName.ToString
                        Me.txtDocumentPath.Text = .DocumentPath.ToString

                        ' Putting the caret at the end of the text keeps the end of a long name or
                        ' path in view.
                        Me.txtDocumentName.SelectionStart = Len(Me.txtDocumentName.Text)
                        Me.txtDocumentPath.SelectionStart = Len(Me.txtDocumentPath.Text)

                        If VelvidexUtilities.FormatDate(.DocumentDateAdded, FormatDateType.DisplayDate) <> "" Then
                            Me.dtpDocumentDateAdded.Value = CDate(VelvidexUtilities.FormatDate(.DocumentDateAdded, FormatDateType.DisplayDate))
                            Me.dtpDocumentDateAdded.Checked = True
                        Else
                            ' The picker shows today's date but finishes unchecked, so
                            ' SaveDocuments stores Date.MinValue for this field unless the user
                            ' ticks it.
                            Me.dtpDocumentDateAdded.Value = Now
                            Me.dtpDocumentDateAdded.Checked = True
                            Me.dtpDocumentDateAdded.Checked = False
                        End If
                        If VelvidexUtilities.FormatDate(.DocumentDate, FormatDateType.DisplayDate) <> "" Then
                            Me.dtpDocumentDate.Value = CDate(VelvidexUtilities.FormatDate(.DocumentDate, FormatDateType.DisplayDate))
                            Me.dtpDocumentDate.Checked = True
                        Else
                            Me.dtpDocumentDate.Value = Now
                            Me.dtpDocumentDate.Checked = True
                            Me.dtpDocumentDate.Checked = False
                        End If
                        ' The author is matched by SelectedValue as a string, so it must equal the
                        ' value the combo box holds for that person.
                        Me.cboDocumentAuthor.SelectedValue = .DocumentAuthor.ToString
                        Me.txtDocumentVersion.Text = .DocumentVersion.ToString
                    End With
                End If
            Next
        End With

        ' In read-only mode these controls keep whatever enabled state they already had.
        If Velvidex.mbReadOnly = False Then
            Me.btnDocumentsNew.Enabled = True
            Me.btnDocumentsUpdate.Enabled = True
            Me.btnDocumentsRemove.Enabled = True
            Me.grpDocuments.Enabled = True
        End If

        Exit Sub

' Errors are reported and the edit fields cleared, so no partly loaded values remain.
lvwDocumentsClick_Error:
        Call ExceptionHandler()
        Call Me.ClearDocumentsFields()

    End Sub

    ''' <summary>
    ''' Asks for confirmation, removes the selected item from the view, marks the document deleted
    ''' through SaveDocuments, then reselects the item now at the same position.
    ''' </summary>
    Private Sub btnDocumentsRemoveClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDocumentsRemove.Click


        Dim intItemToRemove As Integer
        Dim intItemIndex As Integer
        Dim objListViewItem As ListViewItem

        If MsgBox("Are you sure you wish to proceed with deleting the selected item?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "WelleRio") <> MsgBoxResult.Yes Then Exit Sub

        objListViewItem = Me.lvwDocuments.SelectedItems(0)

        If objListViewItem Is Nothing = False Then
            ' The position is taken before removal so a neighbouring item can be selected
            ' afterwards.
            intItemIndex = objListViewItem.Index
            intItemToRemove = Val(objListViewItem.Tag)
            Me.lvwDocuments.Items.Remove(objListViewItem)
        End If

        ' Only a nonzero id is saved and refreshed; a Tag that Val reads as 0 just disappears from
        ' the view.
        If intItemToRemove <> 0 Then
            Call Me.SaveDocuments(Velvidex.UpdateAction.Delete, intItemToRemove)
            Call Me.RefreshDocuments()
        End If

        If Me.lvwDocuments.Items.Count <> 0 Then
            ' The index is applied to the rebuilt list: removing item 3 of 4 leaves indices 0 to
            ' 2, so the last item (index 2) is selected, while removing item 1 selects whatever
            ' now sits at index 1.
            If intItemIndex > Me.lvwDocuments.Items.Count - 1 Then
                Me.lvwDocuments.Items(Me.lvwDocuments.Items.Count - 1).Selected = True
            Else
                Me.lvwDocuments.Items(intItemIndex).Selected = True
            End If
            ' Setting Selected in code does not raise Click, so the handler is called directly to
            ' load the fields.
            Call Me.lvwDocumentsClick(Me.lvwDocuments, New System.EventArgs)
            Me.lvwDocuments.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Saves the edit fields as a new document when the id Tag is "NEW", otherwise as an update to
    ''' that id, then refreshes and reselects the saved item.
    ''' </summary>
    Private Sub btnDocumentsUpdateClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDocumentsUpdate.Click

        Dim strItemIDToFind As String
        Dim intItemToUpdate As Integer = 0
        Dim objListViewItem As ListViewItem
        Dim bAddNew As Boolean

        bAddNew = False

        ' Without a file name neither an add nor an update is attempted.
        If Me.txtDocumentName.Text = "" Then
            MsgBox("Please select a document to add using the file selection facility.", MsgBoxStyle.Information, "WelleRio")
            Exit Sub
        Else
            If Me.txtDocumentId.Tag = "NEW" Then
                Call Me.SaveDocuments(Velvidex.UpdateAction.Add)
                bAddNew = True
            Else
                strItemIDToFind = Me.txtDocumentId.Tag
                Call Me.SaveDocuments(Velvidex.UpdateAction.Update, Val(strItemIDToFind))
            End If
        End If

        ' The list is rebuilt whether or not the save succeeded.
        Call Me.RefreshDocuments()

        ' A new document's id is not returned here, so the item with the largest id is taken as
        ' the new one; with tags 3, 7 and 5 the item tagged 7 is selected.
        If bAddNew = True Then
            For Each objListViewItem In Me.lvwDocuments.Items
                If Val(objListViewItem.Tag) > intItemToUpdate Then intItemToUpdate = Val(objListViewItem.Tag)
            Next

            For Each objListViewItem In Me.lvwDocuments.Items
                If Val(objListViewItem.Tag) = intItemToUpdate Then
                    objListViewItem.Selected = True
                    objListViewItem.EnsureVisible()
                    Call Me.lvwDocumentsClick(Me.lvwDocuments, New System.EventArgs)
                    Me.lvwDocuments.Focus()
                    Exit For
                End If
            Next
        Else
            For Each objListViewItem In Me.lvwDocuments.Items
                ' This compares the Tag text with the saved id text, so the two strings must match
                ' exactly.
                If objListViewItem.Tag = strItemIDToFind Then
                    objListViewItem.Selected = True
                    objListViewItem.EnsureVisible()
                    Call Me.lvwDocumentsClick(Me.lvwDocuments, New System.EventArgs)
                    Me.lvwDocuments.Focus()
                    Exit For
                End If
            Next
        End If

        If Me.btnDocumentsRemove.Enabled = False Then
            Me.btnDocumentsRemove.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Starts a new document, but only for a meeting whose code Tag is a saved nonzero id; it
    ''' clears the fields, marks the id Tag "NEW" and opens the file picker.
    ''' </summary>
    Private Sub btnDocumentsNewClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDocumentsNew.Click

        If Me.txtMeetingCode.Tag = "NEW" Or Val(Me.txtMeetingCode.Tag) = 0 Then
            MsgBox("Please select a meeting before associating documents.", MsgBoxStyle.Exclamation, "WelleRio")
            Exit Sub
        End If

        Call Me.ClearDocumentsFields()
        Me.txtDocumentId.Tag = "NEW"

        Me.btnDocumentsUpdate.Enabled = True
        Me.grpDocuments.Enabled = True

        ' If the picker is cancelled the name stays empty and Update will refuse to save.
        Call Me.OpenFileDocument()

    End Sub

    ''' <summary>
    ''' Shows a file picker and splits the chosen file into name and folder at the last directory
    ''' separator; returns False when the dialog is cancelled.
    ''' </summary>
    Private Function OpenFileDocument() As Boolean

        'Sub to open a file dialog for the inserted document
        'document from word, excel or other

        Dim objFileDialog As OpenFileDialog
        Dim strFileName As String
        Dim intTemp As Integer
        Dim intEndPath As Integer
        Dim strFile As String
        Dim strPath As String

        objFileDialog = New OpenFileDialog
        objFileDialog.InitialDirectory = "c:\My Documents"
        objFileDialog.Title = " Documents"
        objFileDialog.Filter = "Excel Spreadsheets (*.xls)|*.xls|PowerPoint Presentations(*.ppt)|*.ppt|Project Documents (*.mpp)|*.mpp|Word Documents (*.doc)|*.doc|All files (*.*)|*.*"
        ' FilterIndex is one-based, so 5 selects the "All files" entry.
        objFileDialog.FilterIndex = 5
        objFileDialog.RestoreDirectory = True


        If objFileDialog.ShowDialog() = DialogResult.OK Then
            strFileName = objFileDialog.FileName
        Else
            OpenFileDocument = False
            Exit Function
        End If

        If strFileName <> "" Then
            ' Records the position of the last separator; for "C:\Docs\a.doc" (13 characters)
            ' separators sit at 3 and 8, so intEndPath ends as 8.
            For intTemp = 1 To strFileName.Length
                If Mid(strFileName, intTemp, 1) = IO.Path.DirectorySeparatorChar Then intEndPath = intTemp
            Next

            ' A nonzero position counts as True; with 8 the file becomes "a.doc" (5 characters
            ' from position 9) and the path "C:\Docs\", keeping its trailing separator.
            If intEndPath Then
                strFile = Mid(strFileName, intEndPath + 1, strFileName.Length - intEndPath)
                strPath = Strings.Left(strFileName, intEndPath)
            Else
                strFile = strFileName
                strPath = ""
            End If

            Me.txtDocumentName.Text = strFile
            Me.txtDocumentPath.Text = strPath
            Me.txtDocumentName.SelectionStart = Len(Me.txtDocumentName.Text)
            Me.txtDocumentPath.SelectionStart = Len(Me.txtDocumentPath.Text)
        End If

    End Function

    ''' <summary>
    ''' Lets the user pick a different file for the document being edited without changing its id
    ''' Tag.
    ''' </summary>
    Private Sub btnFindDocumentClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFindDocument.Click
        Call OpenFileDocument()
    End Sub

    Private Sub lvwDocumentsColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwDocuments.ColumnClick

        Dim bSort As Boolean

        ' Columns 4 and 5 are the document date and date added columns built in
        ' PopulateDocumentsList, and only for these is True passed on.
        If e.Column = 4 Or e.Column = 5 Then bSort = True
        Call VelvidexUtilities.ColumnClick(lvwDocuments, e.Column, bSort, 0)

    End Sub

    ''' <summary>
    ''' Clears the edit fields as soon as the selection becomes empty.
    ''' </summary>
    Private Sub lvwDocumentsSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwDocuments.SelectedIndexChanged

        If Me.lvwDocuments.SelectedItems.Count = 0 Then ClearDocumentsFields()

    End Sub

    ''' <summary>
    ''' Opens the selected file by joining the path column (7) and name column (0), adding a
    ''' separator when the stored path lacks one.
    ''' </summary>
    Private Sub lvwDocumentsDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwDocuments.DoubleClick

        Dim objListViewItem As ListViewItem
        Dim strItem As String
        Dim objDocumentProcess As Process

        objListViewItem = Me.lvwDocuments.SelectedItems(0)

        strItem = objListViewItem.SubItems(7).Text
        If strItem.EndsWith(IO.Path.DirectorySeparatorChar) = False Then strItem = strItem & IO.Path.DirectorySeparatorChar
        strItem = strItem & objListViewItem.SubItems(0).Text

        objDocumentProcess = New System.Diagnostics.Process
        objDocumentProcess.EnableRaisingEvents = False

        Try
            ' Process.Start with a file path opens it in the program associated with its file
            ' type; any failure is shown in a message instead.
            System.Diagnostics.Process.Start(strItem)
        Catch
            MsgBox("Could not open selected document. " & Err.Description, MsgBoxStyle.Exclamation, "WelleRio")
        End Try

    End Sub

    ''' <summary>
    ''' Applies one add, update or delete from the edit fields to MeetingSequence.Documents and
    ''' persists it with DocumentsUpdate; returns True only when that persist succeeds.
    ''' </summary>
    Private Function SaveDocuments(ByVal Action As Velvidex.UpdateAction, Optional ByVal intItemId As Integer = 0) As Boolean

        Dim bFound As Boolean
        Dim objDocument As CalreTia.Document

        On Error GoTo ErrorHandler

        ' The remembered sequence id must be nonzero and equal the id shown on the form, so a
        ' change is never written into a sequence other than the one displayed.
        If mintCurrentSequenceId = 0 Or mintCurrentSequenceId <> Val(Me.txtSequenceId.Text) Then
            MsgBox("An error has occurred in updating this item - identity mismatch.", MsgBoxStyle.Exclamation, "WelleRio")
            Exit Function
        End If

        If Action = Velvidex.UpdateAction.Delete Then
            ' A delete only flags matching documents as deleted; they stay in the collection until
            ' DocumentsUpdate and the next retrieve.
            For Each objDocument In Me.MeetingSequence.Documents
                With objDocument
                    If intItemId = .DocumentId Then
                        .DocumentDeleted = True
                        bFound = True
                    End If
                End With
            Next
        Else
            If Action = Velvidex.UpdateAction.Add Then
                objDocument = New CalreTia.Document
                bFound = True
            Else
                For Each objDocument In Me.MeetingSequence.Documents
                    ' An update uses the first document with the given id; if none matches,
                    ' nothing is changed or persisted and False is returned.
                    If objDocument.DocumentId = intItemId Then bFound = True : Exit For
                Next
            End If

            If bFound = True Then

                With objDocument
                    .MeetingSequenceId = mintCurrentSequenceId
                    .MeetingId = mintCurrentMeetingId
                    .DocumentName = Me.txtDocumentName.Text
                    .DocumentDesc = Me.txtDocumentDesc.Text
                    .DocumentPath = Me.txtDocumentPath.Text
                    .DocumentAuthor = Me.cboDocumentAuthor.SelectedValue
                    .DocumentVersion = Me.txtDocumentVersion.Text
                    ' An unchecked picker stores Date.MinValue; a checked one stores the picker's
                    ' text, converted to a date on assignment.
                    .DocumentDateAdded = IIf(Me.dtpDocumentDateAdded.Checked, Me.dtpDocumentDateAdded.Text, Date.MinValue)
                    .DocumentDate = IIf(Me.dtpDocumentDate.Checked, Me.dtpDocumentDate.Text, Date.MinValue)
                    .DocumentModifiedBy = Velvidex.VelvidexUser.UserID
                    .DocumentModified = True
                    If Action = Velvidex.UpdateAction.Add Then
                        .DocumentAdded = True
                        ' Only new documents are appended; existing ones are edited in place in
                        ' the collection.
                        Me.MeetingSequence.Documents.Add(objDocument)
                    End If
                End With
            End If
        End If

        If bFound = True Then
            If Me.MeetingSequence.DocumentsUpdate Then
                Return True
            Else
                MsgBox("An error has occurred during the update of the database.", MsgBoxStyle.Critical, "WelleRio")
            End If
        End If

        Exit Function

' Any runtime error in the steps above ends here, with the error reported and a database message
' shown.
ErrorHandler:
        SaveDocuments = False
        Call ExceptionHandler()
        MsgBox("An error has occurred during database update.", MsgBoxStyle.Critical, "WelleRio")


    End Function

    Private Function RefreshDocuments() As Boolean

        'sub to refresh and repopulate the current documents populator
        'equivalent to re-opening page
        Call Me.ClearDocumentsFields()
        ' Reloads documents for the current sequence; clearing the fields first means callers must
        ' reselect and reload an item afterwards.
        Call Me.MeetingSequence.RetrieveDocuments(mintCurrentSequenceId)
        Call Me.PopulateDocumentsList()

    End Function

    ''' <summary>
    ''' Rebuilds the list from documents of the current meeting only, with columns name, extension,
    ''' author, version, document date, date added, description and path, in that order.
    ''' </summary>
    Private Function PopulateDocumentsList()

        'Function to populate the Documents list with values

        Dim objListViewItem As ListViewItem
        Dim objDocument As CalreTia.Document
        Dim strExtension As String
        Dim strDate As String
        Dim strAuthor As String

        On Error GoTo ErrorHandler

        Me.lvwDocuments.Items.Clear()

        For Each objDocument In Me.MeetingSequence.Documents
            With objDocument
                If .MeetingId = mintCurrentMeetingId Then
                    strExtension = VelvidexUtilities.GetDocumentExtension(.DocumentName)
                    objListViewItem = Nothing

                    objListViewItem = New ListViewItem(.DocumentName)
                    objListViewItem.Tag = .DocumentId.ToString
                    objListViewItem.SubItems.Add(strExtension)
                    ' Despite its name, strDate holds the author id here, which is looked up in
                    ' the mntPersonnel reference for display; an empty author gives a blank
                    ' column.
                    strDate = .DocumentAuthor
                    strAuthor = ""
                    If strDate <> "" Then strAuthor = VelvidexUtilities.GetReferenceText(Val(strDate), "mntPersonnel", False, 0)
                    objListViewItem.SubItems.Add(strAuthor)
                    objListViewItem.SubItems.Add(.DocumentVersion.ToString)
                    objListViewItem.SubItems.Add(VelvidexUtilities.FormatDate(.DocumentDate, FormatDateType.DisplayDate))
                    objListViewItem.SubItems.Add(VelvidexUtilities.FormatDate(.DocumentDateAdded, FormatDateType.DisplayDate))
                    objListViewItem.SubItems.Add(.DocumentDesc)
                    objListViewItem.SubItems.Add(.DocumentPath)
                    Me.lvwDocuments.Items.Add(objListViewItem)
                End If
            End With
        Next

        ' An empty list disables the edit group, and the group is re-enabled only by selecting a
        ' document or pressing New.
        If Me.lvwDocuments.Items.Count = 0 Then
            Me.grpDocuments.Enabled = False
        End If

        Exit Function

ErrorHandler:
        Call ExceptionHandler()

    End Function

#End Region

#Region "Screen Interface"

    ''' <summary>
    ''' Tabs 0 and 2 allow saving from the button, menu and toolbar, tabs 1 and 3 disable all three,
    ''' and any other index leaves them unchanged.
    ''' </summary>
    Private Sub tabMinutesActionsTabChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMinutesActions.SelectedIndexChanged

        'Enable or disable saving depending on the selected tab

        Select Case Me.tabMinutesActions.SelectedIndex
            Case 0, 2
                Me.btnSave.Enabled = True
                Me.mnuMainSave.Enabled = True
                Me.tbrMainSave.Enabled = True
            Case 1, 3
                Me.btnSave.Enabled = False
                Me.mnuMainSave.Enabled = False
                Me.tbrMainSave.Enabled = False
        End Select

    End Sub

#End Region

    Private Sub btnGenerateMinutesDocumentClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenerateMinutesDocument.Click

        Call GenerateStandardMinutesDocument()

    End Sub

End Class
