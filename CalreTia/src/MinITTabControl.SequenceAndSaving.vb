' Handles the sequence and meeting tabs of the minutes control: sets dirty flags when fields
' change, saves a meeting sequence, saves the current minute and its attendees, and emails a
' chosen document to meeting attendees through Outlook. The Modified* handlers set
' mbSequenceModified or mbMinutesModified, Reset clears them, and SaveSequence writes the sequence
' only when its flag is set. SaveSequence and UpdateCurrentMinute treat a Tag of "NEW" on
' SequenceId or MeetingCode as an unsaved record. New sequences are written first and then added
' to the tree under a key derived from their level, using the identity returned by the update.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Partial Public Class MinITTabControl
	Inherits System.Windows.Forms.UserControl
#Region " Windows Form Designer generated code "



#End Region

    'Used for speed access to current meeting

    'Flags to indicate which data tabs have been modified

    '*** delegates required by this class

    Private Sub btnGenerateMinutesDocumentClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Builds the standard minutes document for the current meeting; nothing else happens on
        ' this click.
        GenerateStandardMinutesDocument()

    End Sub

	Private Sub btnDistributeMinutesClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Any runtime error from here on, including Outlook automation failures, jumps to
        ' ErrHandler, which logs it, restores the cursor and shows a generic message.
        On Error GoTo ErrHandler

        Dim fd As New OpenFileDialog()

        Dim strPathName As String = ""
        ' Outlook is started before the checks below, so it is created even when a check then
        ' returns early.
        Dim objOutlook As New Outlook.Application()      'create the Outlook session.
        Dim objMail As Outlook.MailItem 'create a new mail item.
        Dim objNameSpace As Outlook.NameSpace 'declare a Outlook namespace object.

        objNameSpace = objOutlook.GetNamespace("MAPI")

        Dim strRecipients As String = ""
        Dim strReferenceText As String
        Dim strAttendeeId As String
        Dim strEmailAddress As String
        Dim strUnresolvedRecipients As String = ""

        Dim strSubject As String
        Dim strBodyText As String

        Dim rdtAttendees As DataTable
        Dim rowSeq As DataRow
        '
        ' Check we have a selected meeting sequence
        '
        If Val(SequenceId.Text) = 0 Then
            MsgBox("Please select a meeting sequence.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            Return
        End If
        '
        ' Check user has selected a meeting title
        '
        If SequenceTitle.Text = "" Then
            MsgBox("Please enter a title for the meeting sequence.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            SequenceTitle.Focus()
            Return
        End If
        '
        '     Check we have a selected minutes document
        '
        If Val(MeetingCode.Tag) = 0 Then
            MsgBox("Please select a meeting.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            MinutesList.Focus()
            Return
        End If
        '
        ' Check current meeting has been assigned a code
        '
        If MeetingCode.Text = "" Then
            MsgBox("Please enter a code for the selected meeting.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            MinutesList.Focus()
            Return
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        fd.InitialDirectory = System.Environment.GetFolderPath _
            (System.Environment.SpecialFolder.Personal)

        fd.Title = " Documents"
        fd.Filter = "Excel Spreadsheets (*.xls)|*.xls|" + _
                    "PowerPoint Presentations(*.ppt)|*.ppt|" + _
                    "Project Documents (*.mpp)|*.mpp|" + _
                    "Word Documents (*.doc)|*.doc|" + _
                    "All files (*.*)|*.*"
        ' Index 5 is the last filter in the list, "All files", so every file type is shown by
        ' default.
        fd.FilterIndex = 5
        fd.RestoreDirectory = True

        If fd.ShowDialog() = DialogResult.OK Then
            strPathName = fd.FileName
        End If

        ' Cancelling the dialog leaves strPathName empty, which ends the distribution here.
        If strPathName = "" Then
            MsgBox("No document selected for distribution.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            Return
        End If

        Me.Refresh()

        rdtAttendees = MeetingAttendees.DataSource
        '
        ' Build distribution list of attendees who have either attended, sent an 
        ' apology, were copied on or were absent from the meeting. 
        '
        If Not rdtAttendees Is Nothing Then
            For Each rowSeq In rdtAttendees.Rows
                ' A row is included if any one of the four flags is "1"; ToString means a numeric
                ' 1 and a string "1" both match.
                If rowSeq("mtgAttendeeAttended").ToString = "1" Or rowSeq("mtgAttendeeApologyReceived").ToString = "1" Or rowSeq("mtgAttendeeCopy").ToString = "1" Or rowSeq("mtgAttendeeAbsent").ToString = "1" Then

                    strAttendeeId = rowSeq("mtgAttendeeID").ToString
                    ' Attendees with no email address are not dropped silently; their reference
                    ' text is gathered so the user can be told who was left out.
                    strEmailAddress = GET_EMAIL_ADDRESS.Invoke(strAttendeeId)
                    If strEmailAddress <> "" Then
                        strRecipients = strRecipients + strEmailAddress + "; "  'add each recipient to the list.
                    Else
                        strReferenceText = GET_REFERENCE_TEXT.Invoke(strAttendeeId, "mntPersonnel", False, 0)
                        strUnresolvedRecipients = strUnresolvedRecipients + strReferenceText + "; "
                    End If

                End If
            Next
            '
            ' remove final semicolon and space if not empty
            '
            If Len(strRecipients) > 0 Then
                ' Drops the trailing "; " separator, for example "a@x; b@y; " (10 characters)
                ' becomes "a@x; b@y" (8 characters).
                strRecipients = Microsoft.VisualBasic.Left(strRecipients, Len(strRecipients) - 2)
            End If

        End If

        ' This only warns; the mail is still created below with an empty To line so the user can
        ' add recipients by hand.
        If Len(strRecipients) = 0 Then
            MsgBox("No attendee recipients selected for distribution list.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
        End If

        If Len(strUnresolvedRecipients) > 0 Then
            ' Replaces the final "; " with a full stop before listing the unresolved names.
            strUnresolvedRecipients = Microsoft.VisualBasic.Left(strUnresolvedRecipients, Len(strUnresolvedRecipients) - 2) + "."
            MsgBox("The following attendees could not be included in the distribution list" & vbCrLf & _
            "as email addresses have not been defined, " & vbCrLf & strUnresolvedRecipients, MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
        End If


        strSubject = "Meeting Minutes " + FORMAT_DATE.Invoke(MeetingDate.Value, DateFormatType.ddmmmyyyy) + " (" + MeetingCode.Text + ") " + SequenceTitle.Text
        strBodyText = "Dear All" + vbCrLf + vbCrLf
        strBodyText = strBodyText + "Please find attached the minutes for the following meeting:"
        strBodyText = strBodyText + vbCrLf + vbCrLf
        strBodyText = strBodyText & SequenceTitle.Text & vbCrLf
        strBodyText = strBodyText + FORMAT_DATE.Invoke(MeetingDate.Value, DateFormatType.ddmmmyyyy)
        strBodyText = strBodyText + vbCrLf + vbCrLf + "Kind regards"

        objMail = objOutlook.CreateItem(Outlook.OlItemType.olMailItem)
        objMail.Subject = strSubject
        objMail.To = strRecipients
        objMail.Body = strBodyText
        objMail.Attachments.Add(strPathName)
        ' The mail is displayed rather than sent, so the user can review the recipients, subject
        ' and body before sending from Outlook.
        objMail.Display()

        objOutlook = Nothing
        objNameSpace = Nothing

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Return

ErrHandler:
        ExceptionHandler()

        System.Windows.Forms.Cursor.Current = Cursors.Default
        MsgBox("An error occurred distributing minutes.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)

    End Sub


	Private Sub ModifiedSequenceTextFields(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' Marks the sequence as dirty so that SaveSequence writes it; the other handlers below do
		' the same for their own flag.
		mbSequenceModified = True

    End Sub


	Private Sub ModifiedSequenceDates(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mbSequenceModified = True

    End Sub


	Private Sub ModifiedSequenceCombos(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mbSequenceModified = True

    End Sub


	Private Sub ModifiedMeetingTextFields(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Meeting fields set mbMinutesModified rather than the sequence flag, so the two records
        ' are tracked separately.
        mbMinutesModified = True

    End Sub


	Private Sub ModifiedMeetingCombos(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mbMinutesModified = True

    End Sub


	Private Sub ModifiedMeetingDates(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mbMinutesModified = True

    End Sub

	Private Sub MeetingTimesValidation(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Changing the meeting times recomputes the meeting cost.
        CalculateMeetingCost()

    End Sub

    ''' <summary>
    ''' Checks that start is not after end and corrects the end time instead of setting e.Cancel, so
    ''' focus is not held in the control.
    ''' </summary>
    Private Sub MeetingTimesValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Dim bDateError As Boolean

        ' The actual times are compared only when both are checked; otherwise the expected times
        ' are compared. DateDiff(Minute, End, Start) is positive when start is later, e.g. start
        ' 10:30 and end 10:00 give 30, so the end is moved to 10:30.
        If MeetingActualEnd.Checked = True And MeetingActualStart.Checked = True Then
            bDateError = (DateDiff(DateInterval.Minute, _
                MeetingActualEnd.Value, MeetingActualStart.Value) > 0)
            If bDateError = True Then
                MsgBox("Start time must not be after end time for meeting.", _
                    MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
                MeetingActualEnd.Value = MeetingActualStart.Value
            End If
        Else
            bDateError = (DateDiff(DateInterval.Minute, _
                MeetingExpectedEnd.Value, MeetingExpectedStart.Value) > 0)
            If bDateError = True Then
                MsgBox("Start time must not be after end time for meeting.", _
                    MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
                MeetingExpectedEnd.Value = MeetingExpectedStart.Value
            End If
        End If


    End Sub


    Public Sub Reset()
        ' Clears all three dirty flags, including the actions flag that is not set in this part of
        ' the class.
        mbMinutesModified = False
        mbSequenceModified = False
        mbActionsModified = False
    End Sub

    Private Sub SaveSequence()
        '
        ' save current meeting if text fields modified
        '
        On Error GoTo ErrHandler
        '
        ' Don't try to add a node to tree if this is a new object
        '
        If mintCurrentSequenceId = 0 And SequenceId.Tag <> "NEW" Then
            Return
        End If
        '
        ' Prevent tabcontrol_selectedindexchange event from occuring twice
        '
        If mintCurrentSequenceId <> Val(SequenceId.Text) Then
            MsgBox("An error has occurred in updating this item - identity mismatch.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
            Return
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If mbSequenceModified Then

            With Me.MeetingSequence

                .MeetingTitle = SequenceTitle.Text
                .MeetingPurpose = SequencePurpose.Text
                .MeetingDefaultVenue = SequenceDefaultLocation.Text

                .MeetingFrequency = SequenceFrequency.SelectedValue

                ' Only the field that belongs to the frequency is kept and the others are cleared:
                ' weekly ("W") and fortnightly ("F") keep the weekday, daily ("D") keeps neither,
                ' and any other code keeps the free-text date description.
                Select Case SequenceFrequency.SelectedValue.ToString

                    Case "D"    'Daily meeting
                        .MeetingDay = 0
                        .MeetingDateDesc = ""

                    Case "W", "F"  'Weekly/fortnightly meeting
                        .MeetingDay = CInt(SequenceWeekDay.SelectedValue)
                        .MeetingDateDesc = ""

                    Case Else  'Monthly/quarterly meeting
                        .MeetingDay = 0
                        .MeetingDateDesc = SequenceDateText.Text

                End Select
                '
                ' Initial date is used to calculate whether a meeting is 
                ' on weekly or fortnightly basis (odd/even weeks)
                '
                .MeetingInitialDate = SequenceInitialDate.Text
                .MeetingSequenceModifiedBy = GET_USER.Invoke.UserID
                .MeetingSequenceAdded = False
                .MeetingSequenceModified = True

                ' A sequence id of 0 means the record does not exist yet, so the update is run as
                ' an insert.
                If mintCurrentSequenceId = 0 Then
                    .MeetingSequenceAdded = True
                End If

                If Not .Update(mintCurrentSequenceId, .MeetingSequenceAdded) Then
                    MsgBox("Could not update meeting details.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                    ' On failure the sequence flag stays set, so a later save tries the write
                    ' again.
                    Return

                Else
                    If .MeetingSequenceAdded Then
                        ' After an insert, the new identity from the sequence object becomes the
                        ' current id, which the tree node key below relies on.
                        mintCurrentSequenceId = .MeetingSequenceId
                    End If
                End If

            End With

        End If
        '
        ' If this is a new sequence, add an entry to the tree
        '
        If SequenceId.Tag = "NEW" And Not TreeView Is Nothing Then

            Dim strBaseNodeKey As String
            Dim strNodeKey As String

            strBaseNodeKey = MeetingSequence.MeetingLevel.ToString

            ' Maps the level code to the tree's key prefix; any unknown level falls back to the
            ' organisational prefix "OR". For example, level "PRJ" with level id 12 gives parent
            ' key "PJ12", and the new node's key is "MS" plus the sequence id.
            Select Case strBaseNodeKey
                Case "PRG"
                    strBaseNodeKey = "PG"

                Case "PRJ"
                    strBaseNodeKey = "PJ"

                Case "INI"
                    strBaseNodeKey = "PI"

                Case "ORG"
                    strBaseNodeKey = "OR"

                Case Else
                    strBaseNodeKey = "OR"

            End Select

            strNodeKey = strBaseNodeKey + MeetingSequence.MeetingLevelId.ToString

            ADD_TREE_NODE.Invoke(TreeView, strNodeKey, "MS" + mintCurrentSequenceId.ToString, SequenceTitle.Text, True)

        End If
        '
        ' Set flag to prevent reloading sequence
        '
        mbSequenceModified = False

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Return

ErrHandler:
        ExceptionHandler()
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    Public Sub ForceMinutesListClick()
        ' Runs the list's click handler with Nothing for the event args, so that handler must not
        ' depend on e.
        lvwMinutesListClick(lvwMinutesList, Nothing)
    End Sub

    Public Sub ForceActionsListClick()
        lvwActionsListClick(lvwActionsList, Nothing)

    End Sub


    Public Sub ClearSequenceFields()

        SequenceId.Text = ""
        SequenceId.Tag = ""
        SequenceLevelName.Text = ""
        SequenceTitle.Text = ""
        SequencePurpose.Text = ""
        SequenceDefaultLocation.Text = ""

        ' Leaves the date picker unchecked with today's value.
        SequenceInitialDate.Value = Now
        SequenceInitialDate.Checked = True
        SequenceInitialDate.Checked = False

        ' Each combo is reset only when it has items, because setting SelectedIndex to 0 on an
        ' empty list would throw.
        If SequenceFrequency.Items.Count > 0 Then SequenceFrequency.SelectedIndex = 0
        If SequenceDay.Items.Count > 0 Then SequenceDay.SelectedIndex = 0
        If SequenceWeekDay.Items.Count > 0 Then SequenceWeekDay.SelectedIndex = 0
        SequenceDay.Visible = False
        SequenceDay.Enabled = False
        SequenceWeekDay.Visible = True
        SequenceWeekDay.Enabled = False
        SequenceDateText.Visible = False

        ' Cleared after the fields are reset so the cleared form does not count as an unsaved
        ' edit.
        mbSequenceModified = False

    End Sub

    Private Function SaveAttendees() As Boolean

        Dim rdtAttendees As DataTable
        Dim rsAttendees As Minutes

        rsAttendees = New Minutes()
        '
        ' Get attendee data from the grid
        '
        rdtAttendees = MeetingAttendees.DataSource
        ' With no grid data source the function keeps its default value and returns False.
        If Not rdtAttendees Is Nothing Then
            SaveAttendees = rsAttendees.UpdateAttendeeData(mintCurrentMeetingId, GET_USER.Invoke.UserID, rdtAttendees)
            If Not SaveAttendees Then
            End If
        End If

        Return SaveAttendees

    End Function

    Public Sub SearchSequence(ByVal tvwTree As Windows.Forms.TreeView, ByVal treeNode As Windows.Forms.TreeNode)

        Dim strNodeKey As String
        ' Builds the tree key of the current selection from its type and id; sub-programmes and
        ' sub-projects share their parent's prefix, and any unknown type goes to "OR1", for
        ' example "PRG" with id 7 gives "PG7".
        Select Case mstrCurrentSelectionType

            Case "ORG"  'Organisational level
                strNodeKey = "OR" + mintCurrentSelectionID.ToString
            Case "PRG", "SPG" 'Parent programme/sub-programme
                strNodeKey = "PG" + mintCurrentSelectionID.ToString
            Case "PRJ", "SPJ"  'Parent project/sub-project
                strNodeKey = "PJ" + mintCurrentSelectionID.ToString
            Case "INI"  'Initiative
                strNodeKey = "PI" + mintCurrentSelectionID.ToString
            Case Else
                strNodeKey = "OR1" 'Corporate level

        End Select

        FIND_TREE_NODE.Invoke(tvwTree, treeNode, strNodeKey, False)

    End Sub

    Public Function UpdateCurrentMinute() As Boolean

        Dim bUpdatingNewMinute As Boolean = False
        Dim UpdateOK As Boolean
        Dim strCurrentMinuteId As String

        ' A Tag of "NEW" means the minute has not been stored yet, so it is added with id 0;
        ' otherwise the Tag holds the existing id.
        If MeetingCode.Tag = "NEW" Then
            bUpdatingNewMinute = True
        Else
            strCurrentMinuteId = MeetingCode.Tag
        End If

        If bUpdatingNewMinute Then
            UpdateOK = SaveMinutes(UpdateAction.Add, 0)
        Else
            UpdateOK = SaveMinutes(UpdateAction.Update, CInt(Val(strCurrentMinuteId)))
        End If

        ' Attendees are saved only for an existing minute, and their result does not change the
        ' value this function returns.
        If Not bUpdatingNewMinute Then
            SaveAttendees()
        End If

        Return UpdateOK

    End Function


End Class
