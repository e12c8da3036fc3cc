' A user control that keeps the current sequence and selection state in private fields and exposes
' its child controls through read-only properties, so outside code reads and fills the forms
' itself. On load it sets up the two data grids and then calls HookEvents. A frequency handler
' shows either the weekday picker or the free-text date box, depending on the frequency code
' chosen. ClearDocumentsFields resets the document form to a blank, locked state, and read-only
' mode decides whether the New button can be used.
Partial Public Class MinITTabControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Plain pass-through to a private field with no validation. Any integer is stored as given and
    ''' handed back unchanged, and so are the other state properties below.
    ''' </summary>
    Public Property CurrentSequenceId() As Integer
        Get
            Return mintCurrentSequenceId
        End Get
        Set(ByVal Value As Integer)
            mintCurrentSequenceId = Value
        End Set
    End Property

    Public Property ApplicationPath() As String
        Get
            Return mstrApplicationPath
        End Get
        Set(ByVal Value As String)
            mstrApplicationPath = Value
        End Set
    End Property

    ''' <summary>
    ''' The selection type and name are free strings stored exactly as assigned. Nothing here checks
    ''' that they agree with CurrentSelectionId, so callers must set the three together.
    ''' </summary>
    Public Property CurrentSelectionType() As String
        Get
            Return mstrCurrentSelectionType
        End Get
        Set(ByVal Value As String)
            mstrCurrentSelectionType = Value
        End Set
    End Property

    Public Property CurrentSelectionName() As String
        Get
            Return mstrCurrentSelectionName
        End Get
        Set(ByVal Value As String)
            mstrCurrentSelectionName = Value
        End Set
    End Property

    Public Property CurrentSelectionId() As Integer
        Get
            Return mintCurrentSelectionID
        End Get
        Set(ByVal Value As Integer)
            mintCurrentSelectionID = Value
        End Set
    End Property

    ''' <summary>
    ''' The base OnLoad runs first so the Load event reaches its subscribers. The control's own
    ''' setup then follows in a fixed order.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Both grids are set up before HookEvents runs. Whatever HookEvents attaches is therefore
        ' not yet in place while the grids are being built.
        Call InitialiseAttendeeDataGrid()
        Call InitialiseActionUpdatesDataGrid()

        Call HookEvents()

    End Sub

    ' Public Control Properties:

    ' Sequence Level Details:
    Public ReadOnly Property TabControl() As System.Windows.Forms.TabControl
        Get
            ' Each accessor returns the live child control, not a copy. Callers can change its
            ' text, items, enabled state and visibility directly. ReadOnly only stops the
            ' reference itself being swapped for another control.
            Return Me.tabMinutesActions
        End Get
    End Property
    Public ReadOnly Property SequenceTitle() As System.Windows.Forms.TextBox
        Get
            Return Me.txtSequenceTitle
        End Get
    End Property
    Public ReadOnly Property MeetingCode() As System.Windows.Forms.TextBox
        Get
            Return Me.txtMeetingCode
        End Get
    End Property
    Public ReadOnly Property MinutesList() As System.Windows.Forms.ListView
        Get
            Return Me.lvwMinutesList
        End Get
    End Property
    Public ReadOnly Property LevelType() As System.Windows.Forms.Label
        Get
            Return Me.lblLevelType
        End Get
    End Property
    Public ReadOnly Property SequenceId() As System.Windows.Forms.TextBox
        Get
            Return Me.txtSequenceId
        End Get
    End Property
    Public ReadOnly Property SequenceLevelName() As System.Windows.Forms.TextBox
        Get
            Return Me.txtSequenceLevelName
        End Get
    End Property
    Public ReadOnly Property SelectionId() As System.Windows.Forms.TextBox
        Get
            Return Me.txtSelectionId
        End Get
    End Property
    Public ReadOnly Property SequencePurpose() As System.Windows.Forms.TextBox
        Get
            Return Me.txtSequencePurpose
        End Get
    End Property
    Public ReadOnly Property SequenceDefaultLocation() As System.Windows.Forms.TextBox
        Get
            Return Me.txtSequenceDefaultLocation
        End Get
    End Property
    Public ReadOnly Property SequenceInitialDate() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpSequenceInitialDate
        End Get
    End Property
    Public ReadOnly Property SequenceDay() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboSequenceDay
        End Get
    End Property
    Public ReadOnly Property SequenceWeekDay() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboSequenceWeekDay
        End Get
    End Property
    Public ReadOnly Property SequenceFrequency() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboSequenceFrequency
        End Get
    End Property
    Public ReadOnly Property SequenceDateText() As System.Windows.Forms.TextBox
        Get
            Return Me.txtSequenceDateText
        End Get
    End Property

    ' Minutes Document Tab:
    Public ReadOnly Property DocumentsList() As System.Windows.Forms.ListView
        Get
            Return Me.lvwDocuments
        End Get
    End Property
    Public ReadOnly Property DocumentsDetails() As System.Windows.Forms.GroupBox
        Get
            Return Me.grpDocuments
        End Get
    End Property

    ' Minutes Meetings Tab:
    Public ReadOnly Property MeetingNotes() As System.Windows.Forms.TextBox
        Get
            Return Me.txtMeetingNotes
        End Get
    End Property
    Public ReadOnly Property MinutesDetails() As System.Windows.Forms.GroupBox
        Get
            Return Me.grpMinutesDetails
        End Get
    End Property
    Public ReadOnly Property ActionsList() As System.Windows.Forms.ListView
        Get
            Return Me.lvwActionsList
        End Get
    End Property
    Public ReadOnly Property ActionDetails() As System.Windows.Forms.GroupBox
        Get
            Return Me.grpActionDetails
        End Get
    End Property
    Public ReadOnly Property ActionDescription() As System.Windows.Forms.TextBox
        Get
            Return Me.txtActionDetails
        End Get
    End Property
    ''' <summary>
    ''' These two properties give out the DataGrid instances themselves. A caller binding data to
    ''' them works on the same grids that OnLoad prepared.
    ''' </summary>
    Public ReadOnly Property MeetingAttendees() As System.Windows.Forms.DataGrid
        Get
            Return Me.dtgMeetingAttendees
        End Get
    End Property
    Public ReadOnly Property ActionUpdates() As System.Windows.Forms.DataGrid
        Get
            Return Me.dtgActionUpdates
        End Get
    End Property
    Public ReadOnly Property ActionCode() As System.Windows.Forms.TextBox
        Get
            Return Me.txtActionCode
        End Get
    End Property
    Public ReadOnly Property MinutesAttendees() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboMinutesAttendees
        End Get
    End Property
    Public ReadOnly Property MeetingMinutesCreatedBy() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboMeetingMinutesCreatedBy
        End Get
    End Property
    Public ReadOnly Property ActionOwner() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboActionOwner
        End Get
    End Property
    Public ReadOnly Property DocumentAuthor() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboDocumentAuthor
        End Get
    End Property
    Public ReadOnly Property ActionPriority() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboActionPriority
        End Get
    End Property
    Public ReadOnly Property ActionStatus() As System.Windows.Forms.ComboBox
        Get
            Return Me.cboActionStatus
        End Get
    End Property
    Public ReadOnly Property MeetingActualEnd() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpMeetingActualEnd
        End Get
    End Property
    Public ReadOnly Property MeetingActualStart() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpMeetingActualStart
        End Get
    End Property
    Public ReadOnly Property MeetingExpectedEnd() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpMeetingExpectedEnd
        End Get
    End Property
    Public ReadOnly Property MeetingExpectedStart() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpMeetingExpectedStart
        End Get
    End Property
    Public ReadOnly Property MeetingActualLocation() As System.Windows.Forms.TextBox
        Get
            Return Me.txtMeetingActualLocation
        End Get
    End Property
    Public ReadOnly Property MeetingDate() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpMeetingDate
        End Get
    End Property
    Public ReadOnly Property MeetingCost() As System.Windows.Forms.TextBox
        Get
            Return Me.txtMeetingCost
        End Get
    End Property
    Public ReadOnly Property MinutesNew() As System.Windows.Forms.Button
        Get
            Return Me.btnMinutesNew
        End Get
    End Property
    Public ReadOnly Property MinutesRemove() As System.Windows.Forms.Button
        Get
            Return Me.btnMinutesRemove
        End Get
    End Property
    Public ReadOnly Property ActionMeetingCode() As System.Windows.Forms.TextBox
        Get
            Return Me.txtActionMeetingCode
        End Get
    End Property
    Public ReadOnly Property ActionCreated() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpActionCreated
        End Get
    End Property
    Public ReadOnly Property ActionTarget() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpActionTarget
        End Get
    End Property
    Public ReadOnly Property ActionCompletion() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpActionCompletion
        End Get
    End Property
    Public ReadOnly Property ActionUpdate() As System.Windows.Forms.Button
        Get
            Return Me.btnActionUpdate
        End Get
    End Property
    Public ReadOnly Property ActionRemove() As System.Windows.Forms.Button
        Get
            Return Me.btnActionRemove
        End Get
    End Property
    Public ReadOnly Property DocumentId() As System.Windows.Forms.TextBox
        Get
            Return Me.txtDocumentId
        End Get
    End Property
    Public ReadOnly Property DocumentName() As System.Windows.Forms.TextBox
        Get
            Return Me.txtDocumentName
        End Get
    End Property
    Public ReadOnly Property DocumentPath() As System.Windows.Forms.TextBox
        Get
            Return Me.txtDocumentPath
        End Get
    End Property
    Public ReadOnly Property DocumentVersion() As System.Windows.Forms.TextBox
        Get
            Return Me.txtDocumentVersion
        End Get
    End Property
    Public ReadOnly Property DocumentDesc() As System.Windows.Forms.TextBox
        Get
            Return Me.txtDocumentDesc
        End Get
    End Property
    Public ReadOnly Property DocumentDateAdded() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpDocumentDateAdded
        End Get
    End Property
    Public ReadOnly Property DocumentDate() As System.Windows.Forms.DateTimePicker
        Get
            Return Me.dtpDocumentDate
        End Get
    End Property
    Public ReadOnly Property DocumentsNew() As System.Windows.Forms.Button
        Get
            Return Me.btnDocumentsNew
        End Get
    End Property
    Public ReadOnly Property DocumentsUpdate() As System.Windows.Forms.Button
        Get
            Return Me.btnDocumentsUpdate
        End Get
    End Property
    Public ReadOnly Property DocumentsRemove() As System.Windows.Forms.Button
        Get
            Return Me.btnDocumentsRemove
        End Get
    End Property
    Public ReadOnly Property AssignActionTask() As System.Windows.Forms.Button
        Get
            Return Me.btnAssignActionTask
        End Get
    End Property
    Public ReadOnly Property CheckOutlook() As System.Windows.Forms.Button
        Get
            Return Me.btnCheckOutlook
        End Get
    End Property
    Public ReadOnly Property MinutesAttendeesAdd() As System.Windows.Forms.Button
        Get
            Return Me.btnMinutesAttendeesAdd
        End Get
    End Property
    Public ReadOnly Property MinutesAttendeesRemove() As System.Windows.Forms.Button
        Get
            Return Me.btnMinutesAttendeesRemove
        End Get
    End Property
    Public ReadOnly Property ActionNew() As System.Windows.Forms.Button
        Get
            Return Me.btnActionNew
        End Get
    End Property
    Public ReadOnly Property FindDocument() As System.Windows.Forms.Button
        Get
            Return Me.btnFindDocument
        End Get
    End Property
    Public ReadOnly Property GenerateMinutesDocument() As System.Windows.Forms.Button
        Get
            Return Me.btnGenerateMinutesDocument
        End Get
    End Property
    Public ReadOnly Property DistributeMinutes() As System.Windows.Forms.Button
        Get
            Return Me.btnDistributeMinutes
        End Get
    End Property

    ''' <summary>
    ''' Despite its name, this handler reads only SequenceFrequency.SelectedValue. It hides and
    ''' disables all three detail inputs, then shows just the one the chosen frequency needs.
    ''' Because it resets everything first, repeated calls with the same frequency always leave the
    ''' same layout.
    ''' </summary>
    Private Sub cboSequenceDayChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Clear down any values that may or may not be present:
        SequenceDay.Visible = False
        ' Each input is hidden and disabled here so that the branch below only has to switch on
        ' what it needs. Nothing stays visible from a previously chosen frequency.
        SequenceDay.Enabled = False
        SequenceWeekDay.Visible = False
        SequenceWeekDay.Enabled = False
        SequenceDateText.Visible = False
        SequenceDateText.Enabled = False

        ' Now base it on the Frequency this object:

        Select Case SequenceFrequency.SelectedValue

            ' The SelectedValue object is compared with string codes. "D" takes this branch, "W"
            ' or "F" take the next one, and any other value falls to Case Else.
            Case "D" ' Daily 
                ' We need to get the day details for Monday, Tuesday, etc.
                SequenceWeekDay.Visible = True
                ' In the daily case the weekday box becomes visible but keeps the Enabled = False
                ' set above, so it can be seen but not changed. SequenceDay itself stays hidden
                ' here; only its Text is set.
                SequenceDay.Text = "Day"

            Case "W", "F" ' Weekly, Fortnightly
                ' We need to get the day details for Monday, Tuesday, etc and number
                ' of weeks between calls. 
                SequenceWeekDay.Visible = True
                ' Weekly and fortnightly differ from daily only in that the weekday box is also
                ' enabled for input. The caption text is the same "Day".
                SequenceWeekDay.Enabled = True
                SequenceDay.Text = "Day"

            ' Every code other than D, W or F lands here. For example, a value of "M" shows and
            ' enables SequenceDateText and sets the SequenceDay caption to "Details". The weekday
            ' box stays hidden and disabled.
            Case Else   ' Fixed, Monthly, Quarterly, Annual 
                ' We need the dates that the sequence will be used for the calls. We will get these
                ' as numeric values, with the day of the week indicating which day a
                ' number represents
                SequenceDateText.Visible = True
                SequenceDateText.Enabled = True
                SequenceDay.Text = "Details"

        End Select

    End Sub

    ''' <summary>
    ''' Empties every document input, resets both date pickers to now and unchecked, and puts the
    ''' buttons in their no-document state. Only DocumentsNew may come out enabled, depending on
    ''' GET_READ_ONLY.
    ''' </summary>
    Public Sub ClearDocumentsFields()

        Me.DocumentId.Text = ""
        ' The Tag is cleared along with the Text. That way no document identifier is left on the
        ' control from the previous record.
        Me.DocumentId.Tag = ""
        Me.DocumentName.Text = ""
        Me.DocumentPath.Text = ""
        Me.DocumentDesc.Text = ""
        Me.DocumentVersion.Text = ""

        ' The value is set to the current time first, so the picker shows today when it is next
        ' checked.
        Me.DocumentDateAdded.Value = Now()
        Me.DocumentDateAdded.Checked = True
        ' Setting Checked to True and then False makes the picker pass through a checked state
        ' before it ends unchecked, whatever its state was before. The final result is always
        ' unchecked.
        Me.DocumentDateAdded.Checked = False

        ' The document date gets the same reset as the date-added picker: current time, then
        ' toggled to end unchecked.
        Me.DocumentDate.Value = Now()
        Me.DocumentDate.Checked = True
        Me.DocumentDate.Checked = False

        ' The count guard skips an empty author list, where there is nothing to select. Otherwise
        ' the item whose bound value is 0 becomes the selection.
        If Me.DocumentAuthor.Items.Count > 0 Then Me.DocumentAuthor.SelectedValue = 0

        ' New is enabled only when GET_READ_ONLY returns False. In read-only mode every document
        ' button ends up disabled.
        Me.DocumentsNew.Enabled = Not (GET_READ_ONLY())
        ' Update, Remove and the details group are always switched off by this method. They stay
        ' off until other code enables them again.
        Me.DocumentsUpdate.Enabled = False
        Me.DocumentsRemove.Enabled = False
        Me.DocumentsDetails.Enabled = False

    End Sub


End Class
