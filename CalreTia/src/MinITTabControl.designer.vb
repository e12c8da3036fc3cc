Partial Public Class MinITTabControl
    Inherits System.Windows.Forms.UserControl

#Region " Component Designer generated code "

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tabMinutesActions = New System.Windows.Forms.TabControl
        Me.tbpMinutes = New System.Windows.Forms.TabPage
        Me.grpMinutesList = New System.Windows.Forms.GroupBox
        Me.lvwMinutesList = New System.Windows.Forms.ListView
        Me.lvcColumn1 = New System.Windows.Forms.ColumnHeader
        Me.lvcColumn2 = New System.Windows.Forms.ColumnHeader
        Me.lvcColumn3 = New System.Windows.Forms.ColumnHeader
        Me.lvcColumn4 = New System.Windows.Forms.ColumnHeader
        Me.btnMinutesNew = New System.Windows.Forms.Button
        Me.btnMinutesRemove = New System.Windows.Forms.Button
        Me.grpMinutesDetails = New System.Windows.Forms.GroupBox
        Me.txtMeetingCode = New System.Windows.Forms.TextBox
        Me.lblControl24 = New System.Windows.Forms.Label
        Me.cboMeetingMinutesCreatedBy = New System.Windows.Forms.ComboBox
        Me.lblControl13 = New System.Windows.Forms.Label
        Me.dtpMeetingExpectedStart = New System.Windows.Forms.DateTimePicker
        Me.dtpMeetingActualStart = New System.Windows.Forms.DateTimePicker
        Me.dtpMeetingExpectedEnd = New System.Windows.Forms.DateTimePicker
        Me.dtpMeetingActualEnd = New System.Windows.Forms.DateTimePicker
        Me.txtMeetingActualLocation = New System.Windows.Forms.TextBox
        Me.lblControl7 = New System.Windows.Forms.Label
        Me.lblControl10 = New System.Windows.Forms.Label
        Me.lblControl9 = New System.Windows.Forms.Label
        Me.dtpMeetingDate = New System.Windows.Forms.DateTimePicker
        Me.lblControl8 = New System.Windows.Forms.Label
        Me.lblControl11 = New System.Windows.Forms.Label
        Me.lblControl12 = New System.Windows.Forms.Label
        Me.grpMeetingAttendees = New System.Windows.Forms.GroupBox
        Me.txtMeetingCost = New System.Windows.Forms.TextBox
        Me.lblControl27 = New System.Windows.Forms.Label
        Me.dtgMeetingAttendees = New System.Windows.Forms.DataGrid
        Me.btnMinutesAttendeesAdd = New System.Windows.Forms.Button
        Me.btnMinutesAttendeesRemove = New System.Windows.Forms.Button
        Me.cboMinutesAttendees = New System.Windows.Forms.ComboBox
        Me.lblControl14 = New System.Windows.Forms.Label
        Me.btnCheckOutlook = New System.Windows.Forms.Button
        Me.grpMeetingSequenceDetails = New System.Windows.Forms.GroupBox
        Me.cboSequenceWeekDay = New System.Windows.Forms.ComboBox
        Me.lblSequenceDay = New System.Windows.Forms.Label
        Me.cboSequenceDay = New System.Windows.Forms.ComboBox
        Me.txtSelectionId = New System.Windows.Forms.TextBox
        Me.txtSequenceId = New System.Windows.Forms.TextBox
        Me.cboSequenceFrequency = New System.Windows.Forms.ComboBox
        Me.txtSequenceTitle = New System.Windows.Forms.TextBox
        Me.lblControl2 = New System.Windows.Forms.Label
        Me.txtSequenceDefaultLocation = New System.Windows.Forms.TextBox
        Me.lblControl5 = New System.Windows.Forms.Label
        Me.txtSequenceLevelName = New System.Windows.Forms.TextBox
        Me.lblLevelType = New System.Windows.Forms.Label
        Me.lblControl4 = New System.Windows.Forms.Label
        Me.dtpSequenceInitialDate = New System.Windows.Forms.DateTimePicker
        Me.lblControl3 = New System.Windows.Forms.Label
        Me.txtSequencePurpose = New System.Windows.Forms.TextBox
        Me.lblControl1 = New System.Windows.Forms.Label
        Me.txtSequenceDateText = New System.Windows.Forms.TextBox
        Me.tbpActions = New System.Windows.Forms.TabPage
        Me.btnDistributeMinutes = New System.Windows.Forms.Button
        Me.btnGenerateMinutesDocument = New System.Windows.Forms.Button
        Me.lvwActionsList = New System.Windows.Forms.ListView
        Me.lvcActions1 = New System.Windows.Forms.ColumnHeader
        Me.lvcActions2 = New System.Windows.Forms.ColumnHeader
        Me.lvcActions2a = New System.Windows.Forms.ColumnHeader
        Me.lvcActions3 = New System.Windows.Forms.ColumnHeader
        Me.lvcActions4 = New System.Windows.Forms.ColumnHeader
        Me.lvcActions5 = New System.Windows.Forms.ColumnHeader
        Me.lvcActions6 = New System.Windows.Forms.ColumnHeader
        Me.lvcActions7 = New System.Windows.Forms.ColumnHeader
        Me.grpActionDetails = New System.Windows.Forms.GroupBox
        Me.txtActionMeetingCode = New System.Windows.Forms.TextBox
        Me.lblControl26 = New System.Windows.Forms.Label
        Me.dtgActionUpdates = New System.Windows.Forms.DataGrid
        Me.btnAssignActionTask = New System.Windows.Forms.Button
        Me.cboActionStatus = New System.Windows.Forms.ComboBox
        Me.lblControl22 = New System.Windows.Forms.Label
        Me.cboActionPriority = New System.Windows.Forms.ComboBox
        Me.cboActionOwner = New System.Windows.Forms.ComboBox
        Me.lblControl17 = New System.Windows.Forms.Label
        Me.dtpActionCompletion = New System.Windows.Forms.DateTimePicker
        Me.dtpActionTarget = New System.Windows.Forms.DateTimePicker
        Me.txtActionCode = New System.Windows.Forms.TextBox
        Me.lblControl15 = New System.Windows.Forms.Label
        Me.lblControl16 = New System.Windows.Forms.Label
        Me.dtpActionCreated = New System.Windows.Forms.DateTimePicker
        Me.lblControl19 = New System.Windows.Forms.Label
        Me.lblControl20 = New System.Windows.Forms.Label
        Me.lblControl21 = New System.Windows.Forms.Label
        Me.txtActionDetails = New System.Windows.Forms.TextBox
        Me.lblControl18 = New System.Windows.Forms.Label
        Me.lblControl23 = New System.Windows.Forms.Label
        Me.btnActionNew = New System.Windows.Forms.Button
        Me.btnActionUpdate = New System.Windows.Forms.Button
        Me.btnActionRemove = New System.Windows.Forms.Button
        Me.tbpNotes = New System.Windows.Forms.TabPage
        Me.grpSequenceNotes = New System.Windows.Forms.GroupBox
        Me.txtMeetingNotes = New System.Windows.Forms.TextBox
        Me.tbpDocuments = New System.Windows.Forms.TabPage
        Me.btnDocumentsUpdate = New System.Windows.Forms.Button
        Me.btnDocumentsRemove = New System.Windows.Forms.Button
        Me.btnDocumentsNew = New System.Windows.Forms.Button
        Me.grpDocuments = New System.Windows.Forms.GroupBox
        Me.lblControl35 = New System.Windows.Forms.Label
        Me.dtpDocumentDate = New System.Windows.Forms.DateTimePicker
        Me.dtpDocumentDateAdded = New System.Windows.Forms.DateTimePicker
        Me.txtDocumentVersion = New System.Windows.Forms.TextBox
        Me.lblControl36 = New System.Windows.Forms.Label
        Me.lblControl34 = New System.Windows.Forms.Label
        Me.cboDocumentAuthor = New System.Windows.Forms.ComboBox
        Me.lblControl33 = New System.Windows.Forms.Label
        Me.btnFindDocument = New System.Windows.Forms.Button
        Me.lblControl31 = New System.Windows.Forms.Label
        Me.txtDocumentPath = New System.Windows.Forms.TextBox
        Me.txtDocumentName = New System.Windows.Forms.TextBox
        Me.txtDocumentDesc = New System.Windows.Forms.TextBox
        Me.lblControl32 = New System.Windows.Forms.Label
        Me.lblControl30 = New System.Windows.Forms.Label
        Me.txtDocumentId = New System.Windows.Forms.TextBox
        Me.lvwDocuments = New System.Windows.Forms.ListView
        Me.lvcProgDocs1 = New System.Windows.Forms.ColumnHeader
        Me.lvcProgDocs2 = New System.Windows.Forms.ColumnHeader
        Me.lvcProgDocs3 = New System.Windows.Forms.ColumnHeader
        Me.lvcProgDocs4 = New System.Windows.Forms.ColumnHeader
        Me.lvcProgDocs5 = New System.Windows.Forms.ColumnHeader
        Me.lvcProgDocs6 = New System.Windows.Forms.ColumnHeader
        Me.lvcProgDocs7 = New System.Windows.Forms.ColumnHeader
        Me.lvcProgDocs8 = New System.Windows.Forms.ColumnHeader
        Me.tabMinutesActions.SuspendLayout()
        Me.tbpMinutes.SuspendLayout()
        Me.grpMinutesList.SuspendLayout()
        Me.grpMinutesDetails.SuspendLayout()
        Me.grpMeetingAttendees.SuspendLayout()
        CType(Me.dtgMeetingAttendees, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMeetingSequenceDetails.SuspendLayout()
        Me.tbpActions.SuspendLayout()
        Me.grpActionDetails.SuspendLayout()
        CType(Me.dtgActionUpdates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpNotes.SuspendLayout()
        Me.grpSequenceNotes.SuspendLayout()
        Me.tbpDocuments.SuspendLayout()
        Me.grpDocuments.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabMinutesActions
        '
        Me.tabMinutesActions.Controls.Add(Me.tbpMinutes)
        Me.tabMinutesActions.Controls.Add(Me.tbpActions)
        Me.tabMinutesActions.Controls.Add(Me.tbpNotes)
        Me.tabMinutesActions.Controls.Add(Me.tbpDocuments)
        Me.tabMinutesActions.Location = New System.Drawing.Point(6, 3)
        Me.tabMinutesActions.Name = "tabMinutesActions"
        Me.tabMinutesActions.SelectedIndex = 0
        Me.tabMinutesActions.Size = New System.Drawing.Size(704, 562)
        Me.tabMinutesActions.TabIndex = 2
        Me.tabMinutesActions.Tag = "1"
        '
        'tbpMinutes
        '
        Me.tbpMinutes.BackColor = System.Drawing.SystemColors.Control
        Me.tbpMinutes.Controls.Add(Me.grpMinutesList)
        Me.tbpMinutes.Controls.Add(Me.grpMinutesDetails)
        Me.tbpMinutes.Controls.Add(Me.grpMeetingAttendees)
        Me.tbpMinutes.Controls.Add(Me.grpMeetingSequenceDetails)
        Me.tbpMinutes.Location = New System.Drawing.Point(4, 22)
        Me.tbpMinutes.Name = "tbpMinutes"
        Me.tbpMinutes.Size = New System.Drawing.Size(696, 536)
        Me.tbpMinutes.TabIndex = 0
        Me.tbpMinutes.Text = "Minutes"
        '
        'grpMinutesList
        '
        Me.grpMinutesList.Controls.Add(Me.lvwMinutesList)
        Me.grpMinutesList.Controls.Add(Me.btnMinutesNew)
        Me.grpMinutesList.Controls.Add(Me.btnMinutesRemove)
        Me.grpMinutesList.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpMinutesList.Location = New System.Drawing.Point(8, 152)
        Me.grpMinutesList.Name = "grpMinutesList"
        Me.grpMinutesList.Size = New System.Drawing.Size(680, 104)
        Me.grpMinutesList.TabIndex = 1
        Me.grpMinutesList.TabStop = False
        Me.grpMinutesList.Text = "List of Minutes"
        '
        'lvwMinutesList
        '
        Me.lvwMinutesList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcColumn1, Me.lvcColumn2, Me.lvcColumn3, Me.lvcColumn4})
        Me.lvwMinutesList.FullRowSelect = True
        Me.lvwMinutesList.GridLines = True
        Me.lvwMinutesList.HideSelection = False
        Me.lvwMinutesList.Location = New System.Drawing.Point(16, 16)
        Me.lvwMinutesList.MultiSelect = False
        Me.lvwMinutesList.Name = "lvwMinutesList"
        Me.lvwMinutesList.Size = New System.Drawing.Size(544, 80)
        Me.lvwMinutesList.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.lvwMinutesList.TabIndex = 0
        Me.lvwMinutesList.UseCompatibleStateImageBehavior = False
        Me.lvwMinutesList.View = System.Windows.Forms.View.Details
        '
        'lvcColumn1
        '
        Me.lvcColumn1.Text = "Meeting Ref."
        Me.lvcColumn1.Width = 100
        '
        'lvcColumn2
        '
        Me.lvcColumn2.Text = "Meeting Date"
        Me.lvcColumn2.Width = 90
        '
        'lvcColumn3
        '
        Me.lvcColumn3.Text = "Minutes Created By"
        Me.lvcColumn3.Width = 150
        '
        'lvcColumn4
        '
        Me.lvcColumn4.Text = "Location"
        Me.lvcColumn4.Width = 180
        '
        'btnMinutesNew
        '
        Me.btnMinutesNew.BackColor = System.Drawing.SystemColors.Control
        Me.btnMinutesNew.ForeColor = System.Drawing.Color.Blue
        Me.btnMinutesNew.Location = New System.Drawing.Point(592, 24)
        Me.btnMinutesNew.Name = "btnMinutesNew"
        Me.btnMinutesNew.Size = New System.Drawing.Size(72, 23)
        Me.btnMinutesNew.TabIndex = 1
        Me.btnMinutesNew.Tag = ""
        Me.btnMinutesNew.Text = "New"
        Me.btnMinutesNew.UseVisualStyleBackColor = False
        '
        'btnMinutesRemove
        '
        Me.btnMinutesRemove.BackColor = System.Drawing.SystemColors.Control
        Me.btnMinutesRemove.ForeColor = System.Drawing.Color.Blue
        Me.btnMinutesRemove.Location = New System.Drawing.Point(592, 64)
        Me.btnMinutesRemove.Name = "btnMinutesRemove"
        Me.btnMinutesRemove.Size = New System.Drawing.Size(72, 23)
        Me.btnMinutesRemove.TabIndex = 2
        Me.btnMinutesRemove.Tag = ""
        Me.btnMinutesRemove.Text = "Remove"
        Me.btnMinutesRemove.UseVisualStyleBackColor = False
        '
        'grpMinutesDetails
        '
        Me.grpMinutesDetails.Controls.Add(Me.txtMeetingCode)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl24)
        Me.grpMinutesDetails.Controls.Add(Me.cboMeetingMinutesCreatedBy)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl13)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingExpectedStart)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingActualStart)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingExpectedEnd)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingActualEnd)
        Me.grpMinutesDetails.Controls.Add(Me.txtMeetingActualLocation)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl7)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl10)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl9)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingDate)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl8)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl11)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl12)
        Me.grpMinutesDetails.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpMinutesDetails.Location = New System.Drawing.Point(8, 258)
        Me.grpMinutesDetails.Name = "grpMinutesDetails"
        Me.grpMinutesDetails.Size = New System.Drawing.Size(680, 109)
        Me.grpMinutesDetails.TabIndex = 2
        Me.grpMinutesDetails.TabStop = False
        Me.grpMinutesDetails.Text = "Selected Minutes"
        '
        'txtMeetingCode
        '
        Me.txtMeetingCode.Location = New System.Drawing.Point(96, 16)
        Me.txtMeetingCode.MaxLength = 20
        Me.txtMeetingCode.Name = "txtMeetingCode"
        Me.txtMeetingCode.Size = New System.Drawing.Size(72, 20)
        Me.txtMeetingCode.TabIndex = 0
        Me.txtMeetingCode.WordWrap = False
        '
        'lblControl24
        '
        Me.lblControl24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl24.Location = New System.Drawing.Point(16, 16)
        Me.lblControl24.Name = "lblControl24"
        Me.lblControl24.Size = New System.Drawing.Size(72, 15)
        Me.lblControl24.TabIndex = 63
        Me.lblControl24.Text = "Reference"
        '
        'cboMeetingMinutesCreatedBy
        '
        Me.cboMeetingMinutesCreatedBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMeetingMinutesCreatedBy.ItemHeight = 13
        Me.cboMeetingMinutesCreatedBy.Location = New System.Drawing.Point(96, 80)
        Me.cboMeetingMinutesCreatedBy.Name = "cboMeetingMinutesCreatedBy"
        Me.cboMeetingMinutesCreatedBy.Size = New System.Drawing.Size(160, 21)
        Me.cboMeetingMinutesCreatedBy.TabIndex = 2
        '
        'lblControl13
        '
        Me.lblControl13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl13.Location = New System.Drawing.Point(16, 80)
        Me.lblControl13.Name = "lblControl13"
        Me.lblControl13.Size = New System.Drawing.Size(80, 16)
        Me.lblControl13.TabIndex = 62
        Me.lblControl13.Text = "Created by"
        '
        'dtpMeetingExpectedStart
        '
        Me.dtpMeetingExpectedStart.CustomFormat = "HH':'mm"
        Me.dtpMeetingExpectedStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeetingExpectedStart.Location = New System.Drawing.Point(440, 48)
        Me.dtpMeetingExpectedStart.Name = "dtpMeetingExpectedStart"
        Me.dtpMeetingExpectedStart.ShowUpDown = True
        Me.dtpMeetingExpectedStart.Size = New System.Drawing.Size(56, 20)
        Me.dtpMeetingExpectedStart.TabIndex = 4
        '
        'dtpMeetingActualStart
        '
        Me.dtpMeetingActualStart.CustomFormat = "HH':'mm"
        Me.dtpMeetingActualStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeetingActualStart.Location = New System.Drawing.Point(592, 48)
        Me.dtpMeetingActualStart.Name = "dtpMeetingActualStart"
        Me.dtpMeetingActualStart.ShowCheckBox = True
        Me.dtpMeetingActualStart.ShowUpDown = True
        Me.dtpMeetingActualStart.Size = New System.Drawing.Size(72, 20)
        Me.dtpMeetingActualStart.TabIndex = 5
        '
        'dtpMeetingExpectedEnd
        '
        Me.dtpMeetingExpectedEnd.CustomFormat = "HH':'mm"
        Me.dtpMeetingExpectedEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeetingExpectedEnd.Location = New System.Drawing.Point(440, 80)
        Me.dtpMeetingExpectedEnd.Name = "dtpMeetingExpectedEnd"
        Me.dtpMeetingExpectedEnd.ShowUpDown = True
        Me.dtpMeetingExpectedEnd.Size = New System.Drawing.Size(56, 20)
        Me.dtpMeetingExpectedEnd.TabIndex = 6
        '
        'dtpMeetingActualEnd
        '
        Me.dtpMeetingActualEnd.CustomFormat = "HH':'mm"
        Me.dtpMeetingActualEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeetingActualEnd.Location = New System.Drawing.Point(592, 80)
        Me.dtpMeetingActualEnd.Name = "dtpMeetingActualEnd"
        Me.dtpMeetingActualEnd.ShowCheckBox = True
        Me.dtpMeetingActualEnd.ShowUpDown = True
        Me.dtpMeetingActualEnd.Size = New System.Drawing.Size(72, 20)
        Me.dtpMeetingActualEnd.TabIndex = 7
        '
        'txtMeetingActualLocation
        '
        Me.txtMeetingActualLocation.Location = New System.Drawing.Point(96, 48)
        Me.txtMeetingActualLocation.MaxLength = 100
        Me.txtMeetingActualLocation.Name = "txtMeetingActualLocation"
        Me.txtMeetingActualLocation.Size = New System.Drawing.Size(232, 20)
        Me.txtMeetingActualLocation.TabIndex = 1
        Me.txtMeetingActualLocation.WordWrap = False
        '
        'lblControl7
        '
        Me.lblControl7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl7.Location = New System.Drawing.Point(16, 48)
        Me.lblControl7.Name = "lblControl7"
        Me.lblControl7.Size = New System.Drawing.Size(80, 24)
        Me.lblControl7.TabIndex = 27
        Me.lblControl7.Text = "Actual location"
        '
        'lblControl10
        '
        Me.lblControl10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl10.Location = New System.Drawing.Point(336, 80)
        Me.lblControl10.Name = "lblControl10"
        Me.lblControl10.Size = New System.Drawing.Size(112, 23)
        Me.lblControl10.TabIndex = 24
        Me.lblControl10.Text = "Expected end time"
        '
        'lblControl9
        '
        Me.lblControl9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl9.Location = New System.Drawing.Point(336, 48)
        Me.lblControl9.Name = "lblControl9"
        Me.lblControl9.Size = New System.Drawing.Size(104, 16)
        Me.lblControl9.TabIndex = 22
        Me.lblControl9.Text = "Expected start time"
        '
        'dtpMeetingDate
        '
        Me.dtpMeetingDate.Checked = False
        Me.dtpMeetingDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpMeetingDate.Location = New System.Drawing.Point(440, 16)
        Me.dtpMeetingDate.Name = "dtpMeetingDate"
        Me.dtpMeetingDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpMeetingDate.TabIndex = 3
        Me.dtpMeetingDate.Value = New Date(2006, 1, 18, 0, 0, 0, 0)
        '
        'lblControl8
        '
        Me.lblControl8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl8.Location = New System.Drawing.Point(336, 16)
        Me.lblControl8.Name = "lblControl8"
        Me.lblControl8.Size = New System.Drawing.Size(88, 16)
        Me.lblControl8.TabIndex = 42
        Me.lblControl8.Text = "Meeting date"
        '
        'lblControl11
        '
        Me.lblControl11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl11.Location = New System.Drawing.Point(504, 48)
        Me.lblControl11.Name = "lblControl11"
        Me.lblControl11.Size = New System.Drawing.Size(88, 23)
        Me.lblControl11.TabIndex = 34
        Me.lblControl11.Text = "Actual start time"
        '
        'lblControl12
        '
        Me.lblControl12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl12.Location = New System.Drawing.Point(504, 80)
        Me.lblControl12.Name = "lblControl12"
        Me.lblControl12.Size = New System.Drawing.Size(104, 23)
        Me.lblControl12.TabIndex = 36
        Me.lblControl12.Text = "Actual end time"
        '
        'grpMeetingAttendees
        '
        Me.grpMeetingAttendees.Controls.Add(Me.txtMeetingCost)
        Me.grpMeetingAttendees.Controls.Add(Me.lblControl27)
        Me.grpMeetingAttendees.Controls.Add(Me.dtgMeetingAttendees)
        Me.grpMeetingAttendees.Controls.Add(Me.btnMinutesAttendeesAdd)
        Me.grpMeetingAttendees.Controls.Add(Me.btnMinutesAttendeesRemove)
        Me.grpMeetingAttendees.Controls.Add(Me.cboMinutesAttendees)
        Me.grpMeetingAttendees.Controls.Add(Me.lblControl14)
        Me.grpMeetingAttendees.Controls.Add(Me.btnCheckOutlook)
        Me.grpMeetingAttendees.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpMeetingAttendees.Location = New System.Drawing.Point(8, 368)
        Me.grpMeetingAttendees.Name = "grpMeetingAttendees"
        Me.grpMeetingAttendees.Size = New System.Drawing.Size(680, 160)
        Me.grpMeetingAttendees.TabIndex = 3
        Me.grpMeetingAttendees.TabStop = False
        Me.grpMeetingAttendees.Text = "Selected Meeting Attendees"
        '
        'txtMeetingCost
        '
        Me.txtMeetingCost.Location = New System.Drawing.Point(204, 132)
        Me.txtMeetingCost.MaxLength = 20
        Me.txtMeetingCost.Name = "txtMeetingCost"
        Me.txtMeetingCost.ReadOnly = True
        Me.txtMeetingCost.Size = New System.Drawing.Size(72, 20)
        Me.txtMeetingCost.TabIndex = 5
        Me.txtMeetingCost.WordWrap = False
        '
        'lblControl27
        '
        Me.lblControl27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl27.Location = New System.Drawing.Point(40, 132)
        Me.lblControl27.Name = "lblControl27"
        Me.lblControl27.Size = New System.Drawing.Size(168, 16)
        Me.lblControl27.TabIndex = 66
        Me.lblControl27.Text = "Estimated cost of this meeting"
        '
        'dtgMeetingAttendees
        '
        Me.dtgMeetingAttendees.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dtgMeetingAttendees.CaptionVisible = False
        Me.dtgMeetingAttendees.DataMember = ""
        Me.dtgMeetingAttendees.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dtgMeetingAttendees.Location = New System.Drawing.Point(204, 14)
        Me.dtgMeetingAttendees.Name = "dtgMeetingAttendees"
        Me.dtgMeetingAttendees.ParentRowsVisible = False
        Me.dtgMeetingAttendees.PreferredColumnWidth = 77
        Me.dtgMeetingAttendees.PreferredRowHeight = 64
        Me.dtgMeetingAttendees.RowHeaderWidth = 10
        Me.dtgMeetingAttendees.Size = New System.Drawing.Size(460, 108)
        Me.dtgMeetingAttendees.TabIndex = 4
        '
        'btnMinutesAttendeesAdd
        '
        Me.btnMinutesAttendeesAdd.Enabled = False
        Me.btnMinutesAttendeesAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMinutesAttendeesAdd.Location = New System.Drawing.Point(160, 56)
        Me.btnMinutesAttendeesAdd.Name = "btnMinutesAttendeesAdd"
        Me.btnMinutesAttendeesAdd.Size = New System.Drawing.Size(32, 22)
        Me.btnMinutesAttendeesAdd.TabIndex = 2
        Me.btnMinutesAttendeesAdd.TabStop = False
        Me.btnMinutesAttendeesAdd.Text = ">"
        '
        'btnMinutesAttendeesRemove
        '
        Me.btnMinutesAttendeesRemove.Enabled = False
        Me.btnMinutesAttendeesRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMinutesAttendeesRemove.Location = New System.Drawing.Point(160, 78)
        Me.btnMinutesAttendeesRemove.Name = "btnMinutesAttendeesRemove"
        Me.btnMinutesAttendeesRemove.Size = New System.Drawing.Size(32, 22)
        Me.btnMinutesAttendeesRemove.TabIndex = 3
        Me.btnMinutesAttendeesRemove.TabStop = False
        Me.btnMinutesAttendeesRemove.Text = "<"
        '
        'cboMinutesAttendees
        '
        Me.cboMinutesAttendees.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMinutesAttendees.Enabled = False
        Me.cboMinutesAttendees.ItemHeight = 13
        Me.cboMinutesAttendees.Location = New System.Drawing.Point(16, 32)
        Me.cboMinutesAttendees.Name = "cboMinutesAttendees"
        Me.cboMinutesAttendees.Size = New System.Drawing.Size(177, 21)
        Me.cboMinutesAttendees.TabIndex = 1
        '
        'lblControl14
        '
        Me.lblControl14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl14.Location = New System.Drawing.Point(14, 16)
        Me.lblControl14.Name = "lblControl14"
        Me.lblControl14.Size = New System.Drawing.Size(200, 16)
        Me.lblControl14.TabIndex = 64
        Me.lblControl14.Text = "Select person to add to attendees list"
        '
        'btnCheckOutlook
        '
        Me.btnCheckOutlook.ForeColor = System.Drawing.Color.Blue
        Me.btnCheckOutlook.Location = New System.Drawing.Point(504, 130)
        Me.btnCheckOutlook.Name = "btnCheckOutlook"
        Me.btnCheckOutlook.Size = New System.Drawing.Size(160, 23)
        Me.btnCheckOutlook.TabIndex = 6
        Me.btnCheckOutlook.Text = "Refresh from MS Outlook"
        '
        'grpMeetingSequenceDetails
        '
        Me.grpMeetingSequenceDetails.Controls.Add(Me.cboSequenceWeekDay)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblSequenceDay)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.cboSequenceDay)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSelectionId)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceId)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.cboSequenceFrequency)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceTitle)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl2)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceDefaultLocation)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl5)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceLevelName)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblLevelType)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl4)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.dtpSequenceInitialDate)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl3)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequencePurpose)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl1)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceDateText)
        Me.grpMeetingSequenceDetails.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpMeetingSequenceDetails.Location = New System.Drawing.Point(8, 8)
        Me.grpMeetingSequenceDetails.Name = "grpMeetingSequenceDetails"
        Me.grpMeetingSequenceDetails.Size = New System.Drawing.Size(680, 142)
        Me.grpMeetingSequenceDetails.TabIndex = 0
        Me.grpMeetingSequenceDetails.TabStop = False
        Me.grpMeetingSequenceDetails.Text = "Meeting Details"
        '
        'cboSequenceWeekDay
        '
        Me.cboSequenceWeekDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSequenceWeekDay.ItemHeight = 13
        Me.cboSequenceWeekDay.Location = New System.Drawing.Point(440, 108)
        Me.cboSequenceWeekDay.Name = "cboSequenceWeekDay"
        Me.cboSequenceWeekDay.Size = New System.Drawing.Size(96, 21)
        Me.cboSequenceWeekDay.TabIndex = 6
        '
        'lblSequenceDay
        '
        Me.lblSequenceDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSequenceDay.Location = New System.Drawing.Point(344, 108)
        Me.lblSequenceDay.Name = "lblSequenceDay"
        Me.lblSequenceDay.Size = New System.Drawing.Size(72, 16)
        Me.lblSequenceDay.TabIndex = 52
        Me.lblSequenceDay.Text = "Day"
        '
        'cboSequenceDay
        '
        Me.cboSequenceDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSequenceDay.ItemHeight = 13
        Me.cboSequenceDay.Location = New System.Drawing.Point(440, 108)
        Me.cboSequenceDay.Name = "cboSequenceDay"
        Me.cboSequenceDay.Size = New System.Drawing.Size(48, 21)
        Me.cboSequenceDay.TabIndex = 7
        '
        'txtSelectionId
        '
        Me.txtSelectionId.Location = New System.Drawing.Point(624, 80)
        Me.txtSelectionId.MaxLength = 100
        Me.txtSelectionId.Name = "txtSelectionId"
        Me.txtSelectionId.ReadOnly = True
        Me.txtSelectionId.Size = New System.Drawing.Size(16, 20)
        Me.txtSelectionId.TabIndex = 51
        Me.txtSelectionId.Visible = False
        Me.txtSelectionId.WordWrap = False
        '
        'txtSequenceId
        '
        Me.txtSequenceId.Location = New System.Drawing.Point(648, 80)
        Me.txtSequenceId.MaxLength = 100
        Me.txtSequenceId.Name = "txtSequenceId"
        Me.txtSequenceId.ReadOnly = True
        Me.txtSequenceId.Size = New System.Drawing.Size(16, 20)
        Me.txtSequenceId.TabIndex = 50
        Me.txtSequenceId.Visible = False
        Me.txtSequenceId.WordWrap = False
        '
        'cboSequenceFrequency
        '
        Me.cboSequenceFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSequenceFrequency.ItemHeight = 13
        Me.cboSequenceFrequency.Location = New System.Drawing.Point(440, 76)
        Me.cboSequenceFrequency.Name = "cboSequenceFrequency"
        Me.cboSequenceFrequency.Size = New System.Drawing.Size(96, 21)
        Me.cboSequenceFrequency.TabIndex = 5
        '
        'txtSequenceTitle
        '
        Me.txtSequenceTitle.Location = New System.Drawing.Point(96, 46)
        Me.txtSequenceTitle.MaxLength = 100
        Me.txtSequenceTitle.Name = "txtSequenceTitle"
        Me.txtSequenceTitle.Size = New System.Drawing.Size(232, 20)
        Me.txtSequenceTitle.TabIndex = 1
        Me.txtSequenceTitle.WordWrap = False
        '
        'lblControl2
        '
        Me.lblControl2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl2.Location = New System.Drawing.Point(344, 76)
        Me.lblControl2.Name = "lblControl2"
        Me.lblControl2.Size = New System.Drawing.Size(104, 23)
        Me.lblControl2.TabIndex = 33
        Me.lblControl2.Text = "Frequency"
        '
        'txtSequenceDefaultLocation
        '
        Me.txtSequenceDefaultLocation.Location = New System.Drawing.Point(440, 16)
        Me.txtSequenceDefaultLocation.MaxLength = 100
        Me.txtSequenceDefaultLocation.Name = "txtSequenceDefaultLocation"
        Me.txtSequenceDefaultLocation.Size = New System.Drawing.Size(224, 20)
        Me.txtSequenceDefaultLocation.TabIndex = 3
        Me.txtSequenceDefaultLocation.WordWrap = False
        '
        'lblControl5
        '
        Me.lblControl5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl5.Location = New System.Drawing.Point(344, 16)
        Me.lblControl5.Name = "lblControl5"
        Me.lblControl5.Size = New System.Drawing.Size(96, 24)
        Me.lblControl5.TabIndex = 27
        Me.lblControl5.Text = "Default location"
        '
        'txtSequenceLevelName
        '
        Me.txtSequenceLevelName.Location = New System.Drawing.Point(96, 16)
        Me.txtSequenceLevelName.MaxLength = 100
        Me.txtSequenceLevelName.Name = "txtSequenceLevelName"
        Me.txtSequenceLevelName.ReadOnly = True
        Me.txtSequenceLevelName.Size = New System.Drawing.Size(232, 20)
        Me.txtSequenceLevelName.TabIndex = 0
        Me.txtSequenceLevelName.WordWrap = False
        '
        'lblLevelType
        '
        Me.lblLevelType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLevelType.Location = New System.Drawing.Point(16, 16)
        Me.lblLevelType.Name = "lblLevelType"
        Me.lblLevelType.Size = New System.Drawing.Size(100, 23)
        Me.lblLevelType.TabIndex = 17
        Me.lblLevelType.Text = "Programme"
        '
        'lblControl4
        '
        Me.lblControl4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl4.Location = New System.Drawing.Point(16, 46)
        Me.lblControl4.Name = "lblControl4"
        Me.lblControl4.Size = New System.Drawing.Size(96, 23)
        Me.lblControl4.TabIndex = 21
        Me.lblControl4.Text = "Meeting title"
        '
        'dtpSequenceInitialDate
        '
        Me.dtpSequenceInitialDate.Checked = False
        Me.dtpSequenceInitialDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpSequenceInitialDate.Location = New System.Drawing.Point(440, 46)
        Me.dtpSequenceInitialDate.Name = "dtpSequenceInitialDate"
        Me.dtpSequenceInitialDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpSequenceInitialDate.TabIndex = 4
        Me.dtpSequenceInitialDate.Value = New Date(2003, 9, 10, 0, 0, 0, 0)
        '
        'lblControl3
        '
        Me.lblControl3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl3.Location = New System.Drawing.Point(344, 46)
        Me.lblControl3.Name = "lblControl3"
        Me.lblControl3.Size = New System.Drawing.Size(88, 16)
        Me.lblControl3.TabIndex = 42
        Me.lblControl3.Text = "Initial date"
        '
        'txtSequencePurpose
        '
        Me.txtSequencePurpose.AcceptsReturn = True
        Me.txtSequencePurpose.Location = New System.Drawing.Point(96, 76)
        Me.txtSequencePurpose.MaxLength = 2000
        Me.txtSequencePurpose.Multiline = True
        Me.txtSequencePurpose.Name = "txtSequencePurpose"
        Me.txtSequencePurpose.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSequencePurpose.Size = New System.Drawing.Size(232, 59)
        Me.txtSequencePurpose.TabIndex = 2
        '
        'lblControl1
        '
        Me.lblControl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl1.Location = New System.Drawing.Point(16, 76)
        Me.lblControl1.Name = "lblControl1"
        Me.lblControl1.Size = New System.Drawing.Size(96, 32)
        Me.lblControl1.TabIndex = 40
        Me.lblControl1.Text = "Purpose of meetings"
        '
        'txtSequenceDateText
        '
        Me.txtSequenceDateText.Location = New System.Drawing.Point(440, 108)
        Me.txtSequenceDateText.MaxLength = 100
        Me.txtSequenceDateText.Name = "txtSequenceDateText"
        Me.txtSequenceDateText.Size = New System.Drawing.Size(224, 20)
        Me.txtSequenceDateText.TabIndex = 53
        Me.txtSequenceDateText.Visible = False
        Me.txtSequenceDateText.WordWrap = False
        '
        'tbpActions
        '
        Me.tbpActions.Controls.Add(Me.btnDistributeMinutes)
        Me.tbpActions.Controls.Add(Me.btnGenerateMinutesDocument)
        Me.tbpActions.Controls.Add(Me.lvwActionsList)
        Me.tbpActions.Controls.Add(Me.grpActionDetails)
        Me.tbpActions.Controls.Add(Me.btnActionNew)
        Me.tbpActions.Controls.Add(Me.btnActionUpdate)
        Me.tbpActions.Controls.Add(Me.btnActionRemove)
        Me.tbpActions.Location = New System.Drawing.Point(4, 22)
        Me.tbpActions.Name = "tbpActions"
        Me.tbpActions.Size = New System.Drawing.Size(696, 536)
        Me.tbpActions.TabIndex = 1
        Me.tbpActions.Text = "Actions"
        Me.tbpActions.Visible = False
        '
        'btnDistributeMinutes
        '
        Me.btnDistributeMinutes.BackColor = System.Drawing.SystemColors.Control
        Me.btnDistributeMinutes.ForeColor = System.Drawing.Color.Blue
        Me.btnDistributeMinutes.Location = New System.Drawing.Point(136, 504)
        Me.btnDistributeMinutes.Name = "btnDistributeMinutes"
        Me.btnDistributeMinutes.Size = New System.Drawing.Size(112, 23)
        Me.btnDistributeMinutes.TabIndex = 3
        Me.btnDistributeMinutes.Tag = ""
        Me.btnDistributeMinutes.Text = "Distribute Minutes"
        Me.btnDistributeMinutes.UseVisualStyleBackColor = False
        '
        'btnGenerateMinutesDocument
        '
        Me.btnGenerateMinutesDocument.BackColor = System.Drawing.SystemColors.Control
        Me.btnGenerateMinutesDocument.ForeColor = System.Drawing.Color.Blue
        Me.btnGenerateMinutesDocument.Location = New System.Drawing.Point(16, 504)
        Me.btnGenerateMinutesDocument.Name = "btnGenerateMinutesDocument"
        Me.btnGenerateMinutesDocument.Size = New System.Drawing.Size(112, 23)
        Me.btnGenerateMinutesDocument.TabIndex = 2
        Me.btnGenerateMinutesDocument.Tag = ""
        Me.btnGenerateMinutesDocument.Text = "Generate Minutes"
        Me.btnGenerateMinutesDocument.UseVisualStyleBackColor = False
        '
        'lvwActionsList
        '
        Me.lvwActionsList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcActions1, Me.lvcActions2, Me.lvcActions2a, Me.lvcActions3, Me.lvcActions4, Me.lvcActions5, Me.lvcActions6, Me.lvcActions7})
        Me.lvwActionsList.FullRowSelect = True
        Me.lvwActionsList.GridLines = True
        Me.lvwActionsList.HideSelection = False
        Me.lvwActionsList.Location = New System.Drawing.Point(8, 12)
        Me.lvwActionsList.MultiSelect = False
        Me.lvwActionsList.Name = "lvwActionsList"
        Me.lvwActionsList.Size = New System.Drawing.Size(676, 188)
        Me.lvwActionsList.TabIndex = 0
        Me.lvwActionsList.Tag = "1"
        Me.lvwActionsList.UseCompatibleStateImageBehavior = False
        Me.lvwActionsList.View = System.Windows.Forms.View.Details
        '
        'lvcActions1
        '
        Me.lvcActions1.Text = "Ref."
        Me.lvcActions1.Width = 40
        '
        'lvcActions2
        '
        Me.lvcActions2.Text = "Action"
        Me.lvcActions2.Width = 248
        '
        'lvcActions2a
        '
        Me.lvcActions2a.Text = "Actionee"
        Me.lvcActions2a.Width = 80
        '
        'lvcActions3
        '
        Me.lvcActions3.Text = "Date Created"
        Me.lvcActions3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lvcActions3.Width = 75
        '
        'lvcActions4
        '
        Me.lvcActions4.Text = "Target Date"
        Me.lvcActions4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lvcActions4.Width = 75
        '
        'lvcActions5
        '
        Me.lvcActions5.Text = "Actual Date"
        Me.lvcActions5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lvcActions5.Width = 75
        '
        'lvcActions6
        '
        Me.lvcActions6.Text = "Status"
        '
        'lvcActions7
        '
        Me.lvcActions7.Text = ""
        Me.lvcActions7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvcActions7.Width = 0
        '
        'grpActionDetails
        '
        Me.grpActionDetails.Controls.Add(Me.txtActionMeetingCode)
        Me.grpActionDetails.Controls.Add(Me.lblControl26)
        Me.grpActionDetails.Controls.Add(Me.dtgActionUpdates)
        Me.grpActionDetails.Controls.Add(Me.btnAssignActionTask)
        Me.grpActionDetails.Controls.Add(Me.cboActionStatus)
        Me.grpActionDetails.Controls.Add(Me.lblControl22)
        Me.grpActionDetails.Controls.Add(Me.cboActionPriority)
        Me.grpActionDetails.Controls.Add(Me.cboActionOwner)
        Me.grpActionDetails.Controls.Add(Me.lblControl17)
        Me.grpActionDetails.Controls.Add(Me.dtpActionCompletion)
        Me.grpActionDetails.Controls.Add(Me.dtpActionTarget)
        Me.grpActionDetails.Controls.Add(Me.txtActionCode)
        Me.grpActionDetails.Controls.Add(Me.lblControl15)
        Me.grpActionDetails.Controls.Add(Me.lblControl16)
        Me.grpActionDetails.Controls.Add(Me.dtpActionCreated)
        Me.grpActionDetails.Controls.Add(Me.lblControl19)
        Me.grpActionDetails.Controls.Add(Me.lblControl20)
        Me.grpActionDetails.Controls.Add(Me.lblControl21)
        Me.grpActionDetails.Controls.Add(Me.txtActionDetails)
        Me.grpActionDetails.Controls.Add(Me.lblControl18)
        Me.grpActionDetails.Controls.Add(Me.lblControl23)
        Me.grpActionDetails.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpActionDetails.Location = New System.Drawing.Point(8, 208)
        Me.grpActionDetails.Name = "grpActionDetails"
        Me.grpActionDetails.Size = New System.Drawing.Size(680, 292)
        Me.grpActionDetails.TabIndex = 1
        Me.grpActionDetails.TabStop = False
        Me.grpActionDetails.Text = "Selected Action Details"
        '
        'txtActionMeetingCode
        '
        Me.txtActionMeetingCode.Location = New System.Drawing.Point(280, 16)
        Me.txtActionMeetingCode.MaxLength = 20
        Me.txtActionMeetingCode.Name = "txtActionMeetingCode"
        Me.txtActionMeetingCode.ReadOnly = True
        Me.txtActionMeetingCode.Size = New System.Drawing.Size(72, 20)
        Me.txtActionMeetingCode.TabIndex = 0
        Me.txtActionMeetingCode.WordWrap = False
        '
        'lblControl26
        '
        Me.lblControl26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl26.Location = New System.Drawing.Point(200, 16)
        Me.lblControl26.Name = "lblControl26"
        Me.lblControl26.Size = New System.Drawing.Size(72, 15)
        Me.lblControl26.TabIndex = 70
        Me.lblControl26.Text = "Meeting Ref."
        '
        'dtgActionUpdates
        '
        Me.dtgActionUpdates.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dtgActionUpdates.CaptionVisible = False
        Me.dtgActionUpdates.DataMember = ""
        Me.dtgActionUpdates.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dtgActionUpdates.Location = New System.Drawing.Point(96, 176)
        Me.dtgActionUpdates.Name = "dtgActionUpdates"
        Me.dtgActionUpdates.ParentRowsVisible = False
        Me.dtgActionUpdates.PreferredColumnWidth = 77
        Me.dtgActionUpdates.PreferredRowHeight = 64
        Me.dtgActionUpdates.RowHeaderWidth = 10
        Me.dtgActionUpdates.Size = New System.Drawing.Size(560, 100)
        Me.dtgActionUpdates.TabIndex = 66
        '
        'btnAssignActionTask
        '
        Me.btnAssignActionTask.BackColor = System.Drawing.SystemColors.Control
        Me.btnAssignActionTask.ForeColor = System.Drawing.Color.Blue
        Me.btnAssignActionTask.Location = New System.Drawing.Point(264, 140)
        Me.btnAssignActionTask.Name = "btnAssignActionTask"
        Me.btnAssignActionTask.Size = New System.Drawing.Size(96, 22)
        Me.btnAssignActionTask.TabIndex = 63
        Me.btnAssignActionTask.Tag = ""
        Me.btnAssignActionTask.Text = "Assign To Tasks"
        Me.btnAssignActionTask.UseVisualStyleBackColor = False
        '
        'cboActionStatus
        '
        Me.cboActionStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActionStatus.ItemHeight = 13
        Me.cboActionStatus.Location = New System.Drawing.Point(552, 140)
        Me.cboActionStatus.Name = "cboActionStatus"
        Me.cboActionStatus.Size = New System.Drawing.Size(104, 21)
        Me.cboActionStatus.TabIndex = 7
        '
        'lblControl22
        '
        Me.lblControl22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl22.Location = New System.Drawing.Point(448, 140)
        Me.lblControl22.Name = "lblControl22"
        Me.lblControl22.Size = New System.Drawing.Size(96, 16)
        Me.lblControl22.TabIndex = 62
        Me.lblControl22.Text = "Status"
        '
        'cboActionPriority
        '
        Me.cboActionPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActionPriority.ItemHeight = 13
        Me.cboActionPriority.Location = New System.Drawing.Point(552, 16)
        Me.cboActionPriority.Name = "cboActionPriority"
        Me.cboActionPriority.Size = New System.Drawing.Size(104, 21)
        Me.cboActionPriority.TabIndex = 3
        '
        'cboActionOwner
        '
        Me.cboActionOwner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActionOwner.ItemHeight = 13
        Me.cboActionOwner.Location = New System.Drawing.Point(96, 140)
        Me.cboActionOwner.Name = "cboActionOwner"
        Me.cboActionOwner.Size = New System.Drawing.Size(160, 21)
        Me.cboActionOwner.TabIndex = 2
        '
        'lblControl17
        '
        Me.lblControl17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl17.Location = New System.Drawing.Point(16, 140)
        Me.lblControl17.Name = "lblControl17"
        Me.lblControl17.Size = New System.Drawing.Size(88, 16)
        Me.lblControl17.TabIndex = 60
        Me.lblControl17.Text = "Owner"
        '
        'dtpActionCompletion
        '
        Me.dtpActionCompletion.Checked = False
        Me.dtpActionCompletion.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpActionCompletion.Location = New System.Drawing.Point(552, 110)
        Me.dtpActionCompletion.Name = "dtpActionCompletion"
        Me.dtpActionCompletion.ShowCheckBox = True
        Me.dtpActionCompletion.Size = New System.Drawing.Size(104, 20)
        Me.dtpActionCompletion.TabIndex = 6
        Me.dtpActionCompletion.Value = New Date(2005, 12, 19, 0, 0, 0, 0)
        '
        'dtpActionTarget
        '
        Me.dtpActionTarget.Checked = False
        Me.dtpActionTarget.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpActionTarget.Location = New System.Drawing.Point(552, 79)
        Me.dtpActionTarget.Name = "dtpActionTarget"
        Me.dtpActionTarget.ShowCheckBox = True
        Me.dtpActionTarget.Size = New System.Drawing.Size(104, 20)
        Me.dtpActionTarget.TabIndex = 5
        Me.dtpActionTarget.Value = New Date(2003, 9, 10, 0, 0, 0, 0)
        '
        'txtActionCode
        '
        Me.txtActionCode.Location = New System.Drawing.Point(96, 16)
        Me.txtActionCode.MaxLength = 20
        Me.txtActionCode.Name = "txtActionCode"
        Me.txtActionCode.Size = New System.Drawing.Size(80, 20)
        Me.txtActionCode.TabIndex = 0
        Me.txtActionCode.WordWrap = False
        '
        'lblControl15
        '
        Me.lblControl15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl15.Location = New System.Drawing.Point(16, 16)
        Me.lblControl15.Name = "lblControl15"
        Me.lblControl15.Size = New System.Drawing.Size(80, 15)
        Me.lblControl15.TabIndex = 52
        Me.lblControl15.Text = "Action Ref."
        '
        'lblControl16
        '
        Me.lblControl16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl16.Location = New System.Drawing.Point(16, 48)
        Me.lblControl16.Name = "lblControl16"
        Me.lblControl16.Size = New System.Drawing.Size(72, 16)
        Me.lblControl16.TabIndex = 51
        Me.lblControl16.Text = "Action"
        '
        'dtpActionCreated
        '
        Me.dtpActionCreated.Checked = False
        Me.dtpActionCreated.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpActionCreated.Location = New System.Drawing.Point(552, 48)
        Me.dtpActionCreated.Name = "dtpActionCreated"
        Me.dtpActionCreated.Size = New System.Drawing.Size(104, 20)
        Me.dtpActionCreated.TabIndex = 4
        Me.dtpActionCreated.Value = New Date(2003, 9, 10, 0, 0, 0, 0)
        '
        'lblControl19
        '
        Me.lblControl19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl19.Location = New System.Drawing.Point(448, 48)
        Me.lblControl19.Name = "lblControl19"
        Me.lblControl19.Size = New System.Drawing.Size(88, 16)
        Me.lblControl19.TabIndex = 56
        Me.lblControl19.Text = "Date created"
        '
        'lblControl20
        '
        Me.lblControl20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl20.Location = New System.Drawing.Point(448, 80)
        Me.lblControl20.Name = "lblControl20"
        Me.lblControl20.Size = New System.Drawing.Size(120, 23)
        Me.lblControl20.TabIndex = 53
        Me.lblControl20.Text = "Target completion"
        '
        'lblControl21
        '
        Me.lblControl21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl21.Location = New System.Drawing.Point(448, 112)
        Me.lblControl21.Name = "lblControl21"
        Me.lblControl21.Size = New System.Drawing.Size(96, 23)
        Me.lblControl21.TabIndex = 54
        Me.lblControl21.Text = "Actual completion"
        '
        'txtActionDetails
        '
        Me.txtActionDetails.AcceptsReturn = True
        Me.txtActionDetails.Location = New System.Drawing.Point(96, 47)
        Me.txtActionDetails.MaxLength = 2000
        Me.txtActionDetails.Multiline = True
        Me.txtActionDetails.Name = "txtActionDetails"
        Me.txtActionDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtActionDetails.Size = New System.Drawing.Size(336, 84)
        Me.txtActionDetails.TabIndex = 1
        '
        'lblControl18
        '
        Me.lblControl18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl18.Location = New System.Drawing.Point(448, 16)
        Me.lblControl18.Name = "lblControl18"
        Me.lblControl18.Size = New System.Drawing.Size(96, 16)
        Me.lblControl18.TabIndex = 55
        Me.lblControl18.Text = "Priority"
        '
        'lblControl23
        '
        Me.lblControl23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl23.Location = New System.Drawing.Point(15, 184)
        Me.lblControl23.Name = "lblControl23"
        Me.lblControl23.Size = New System.Drawing.Size(88, 24)
        Me.lblControl23.TabIndex = 67
        Me.lblControl23.Text = "Action updates"
        '
        'btnActionNew
        '
        Me.btnActionNew.BackColor = System.Drawing.SystemColors.Control
        Me.btnActionNew.ForeColor = System.Drawing.Color.Blue
        Me.btnActionNew.Location = New System.Drawing.Point(472, 504)
        Me.btnActionNew.Name = "btnActionNew"
        Me.btnActionNew.Size = New System.Drawing.Size(64, 23)
        Me.btnActionNew.TabIndex = 4
        Me.btnActionNew.Tag = ""
        Me.btnActionNew.Text = "New"
        Me.btnActionNew.UseVisualStyleBackColor = False
        '
        'btnActionUpdate
        '
        Me.btnActionUpdate.BackColor = System.Drawing.SystemColors.Control
        Me.btnActionUpdate.ForeColor = System.Drawing.Color.Blue
        Me.btnActionUpdate.Location = New System.Drawing.Point(544, 504)
        Me.btnActionUpdate.Name = "btnActionUpdate"
        Me.btnActionUpdate.Size = New System.Drawing.Size(64, 23)
        Me.btnActionUpdate.TabIndex = 5
        Me.btnActionUpdate.Tag = ""
        Me.btnActionUpdate.Text = "Update"
        Me.btnActionUpdate.UseVisualStyleBackColor = False
        '
        'btnActionRemove
        '
        Me.btnActionRemove.BackColor = System.Drawing.SystemColors.Control
        Me.btnActionRemove.ForeColor = System.Drawing.Color.Blue
        Me.btnActionRemove.Location = New System.Drawing.Point(616, 504)
        Me.btnActionRemove.Name = "btnActionRemove"
        Me.btnActionRemove.Size = New System.Drawing.Size(64, 23)
        Me.btnActionRemove.TabIndex = 6
        Me.btnActionRemove.Tag = ""
        Me.btnActionRemove.Text = "Remove"
        Me.btnActionRemove.UseVisualStyleBackColor = False
        '
        'tbpNotes
        '
        Me.tbpNotes.Controls.Add(Me.grpSequenceNotes)
        Me.tbpNotes.Location = New System.Drawing.Point(4, 22)
        Me.tbpNotes.Name = "tbpNotes"
        Me.tbpNotes.Size = New System.Drawing.Size(696, 536)
        Me.tbpNotes.TabIndex = 2
        Me.tbpNotes.Text = "Notes"
        Me.tbpNotes.Visible = False
        '
        'grpSequenceNotes
        '
        Me.grpSequenceNotes.Controls.Add(Me.txtMeetingNotes)
        Me.grpSequenceNotes.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpSequenceNotes.Location = New System.Drawing.Point(8, 8)
        Me.grpSequenceNotes.Name = "grpSequenceNotes"
        Me.grpSequenceNotes.Size = New System.Drawing.Size(680, 492)
        Me.grpSequenceNotes.TabIndex = 0
        Me.grpSequenceNotes.TabStop = False
        Me.grpSequenceNotes.Text = "Notes"
        '
        'txtMeetingNotes
        '
        Me.txtMeetingNotes.AcceptsReturn = True
        Me.txtMeetingNotes.Enabled = False
        Me.txtMeetingNotes.Location = New System.Drawing.Point(16, 16)
        Me.txtMeetingNotes.MaxLength = 0
        Me.txtMeetingNotes.Multiline = True
        Me.txtMeetingNotes.Name = "txtMeetingNotes"
        Me.txtMeetingNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMeetingNotes.Size = New System.Drawing.Size(648, 464)
        Me.txtMeetingNotes.TabIndex = 1
        '
        'tbpDocuments
        '
        Me.tbpDocuments.Controls.Add(Me.btnDocumentsUpdate)
        Me.tbpDocuments.Controls.Add(Me.btnDocumentsRemove)
        Me.tbpDocuments.Controls.Add(Me.btnDocumentsNew)
        Me.tbpDocuments.Controls.Add(Me.grpDocuments)
        Me.tbpDocuments.Controls.Add(Me.lvwDocuments)
        Me.tbpDocuments.Location = New System.Drawing.Point(4, 22)
        Me.tbpDocuments.Name = "tbpDocuments"
        Me.tbpDocuments.Size = New System.Drawing.Size(696, 536)
        Me.tbpDocuments.TabIndex = 3
        Me.tbpDocuments.Text = "Documents"
        Me.tbpDocuments.Visible = False
        '
        'btnDocumentsUpdate
        '
        Me.btnDocumentsUpdate.ForeColor = System.Drawing.Color.Blue
        Me.btnDocumentsUpdate.Location = New System.Drawing.Point(544, 504)
        Me.btnDocumentsUpdate.Name = "btnDocumentsUpdate"
        Me.btnDocumentsUpdate.Size = New System.Drawing.Size(64, 23)
        Me.btnDocumentsUpdate.TabIndex = 8
        Me.btnDocumentsUpdate.Text = "Update"
        '
        'btnDocumentsRemove
        '
        Me.btnDocumentsRemove.ForeColor = System.Drawing.Color.Blue
        Me.btnDocumentsRemove.Location = New System.Drawing.Point(616, 504)
        Me.btnDocumentsRemove.Name = "btnDocumentsRemove"
        Me.btnDocumentsRemove.Size = New System.Drawing.Size(64, 23)
        Me.btnDocumentsRemove.TabIndex = 9
        Me.btnDocumentsRemove.Text = "Remove"
        '
        'btnDocumentsNew
        '
        Me.btnDocumentsNew.ForeColor = System.Drawing.Color.Blue
        Me.btnDocumentsNew.Location = New System.Drawing.Point(472, 504)
        Me.btnDocumentsNew.Name = "btnDocumentsNew"
        Me.btnDocumentsNew.Size = New System.Drawing.Size(64, 23)
        Me.btnDocumentsNew.TabIndex = 7
        Me.btnDocumentsNew.Text = "New"
        '
        'grpDocuments
        '
        Me.grpDocuments.Controls.Add(Me.lblControl35)
        Me.grpDocuments.Controls.Add(Me.dtpDocumentDate)
        Me.grpDocuments.Controls.Add(Me.dtpDocumentDateAdded)
        Me.grpDocuments.Controls.Add(Me.txtDocumentVersion)
        Me.grpDocuments.Controls.Add(Me.lblControl36)
        Me.grpDocuments.Controls.Add(Me.lblControl34)
        Me.grpDocuments.Controls.Add(Me.cboDocumentAuthor)
        Me.grpDocuments.Controls.Add(Me.lblControl33)
        Me.grpDocuments.Controls.Add(Me.btnFindDocument)
        Me.grpDocuments.Controls.Add(Me.lblControl31)
        Me.grpDocuments.Controls.Add(Me.txtDocumentPath)
        Me.grpDocuments.Controls.Add(Me.txtDocumentName)
        Me.grpDocuments.Controls.Add(Me.txtDocumentDesc)
        Me.grpDocuments.Controls.Add(Me.lblControl32)
        Me.grpDocuments.Controls.Add(Me.lblControl30)
        Me.grpDocuments.Controls.Add(Me.txtDocumentId)
        Me.grpDocuments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDocuments.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpDocuments.Location = New System.Drawing.Point(16, 312)
        Me.grpDocuments.Name = "grpDocuments"
        Me.grpDocuments.Size = New System.Drawing.Size(672, 188)
        Me.grpDocuments.TabIndex = 6
        Me.grpDocuments.TabStop = False
        Me.grpDocuments.Text = "Document Details"
        '
        'lblControl35
        '
        Me.lblControl35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl35.Location = New System.Drawing.Point(16, 152)
        Me.lblControl35.Name = "lblControl35"
        Me.lblControl35.Size = New System.Drawing.Size(96, 16)
        Me.lblControl35.TabIndex = 41
        Me.lblControl35.Text = "Document date"
        '
        'dtpDocumentDate
        '
        Me.dtpDocumentDate.Checked = False
        Me.dtpDocumentDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDocumentDate.Location = New System.Drawing.Point(112, 152)
        Me.dtpDocumentDate.Name = "dtpDocumentDate"
        Me.dtpDocumentDate.ShowCheckBox = True
        Me.dtpDocumentDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpDocumentDate.TabIndex = 6
        Me.dtpDocumentDate.Value = New Date(2005, 1, 6, 0, 0, 0, 0)
        '
        'dtpDocumentDateAdded
        '
        Me.dtpDocumentDateAdded.Checked = False
        Me.dtpDocumentDateAdded.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDocumentDateAdded.Location = New System.Drawing.Point(352, 152)
        Me.dtpDocumentDateAdded.Name = "dtpDocumentDateAdded"
        Me.dtpDocumentDateAdded.ShowCheckBox = True
        Me.dtpDocumentDateAdded.Size = New System.Drawing.Size(96, 20)
        Me.dtpDocumentDateAdded.TabIndex = 7
        Me.dtpDocumentDateAdded.Value = New Date(2005, 1, 6, 0, 0, 0, 0)
        '
        'txtDocumentVersion
        '
        Me.txtDocumentVersion.Location = New System.Drawing.Point(352, 120)
        Me.txtDocumentVersion.MaxLength = 20
        Me.txtDocumentVersion.Name = "txtDocumentVersion"
        Me.txtDocumentVersion.Size = New System.Drawing.Size(96, 20)
        Me.txtDocumentVersion.TabIndex = 5
        Me.txtDocumentVersion.WordWrap = False
        '
        'lblControl36
        '
        Me.lblControl36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl36.Location = New System.Drawing.Point(256, 152)
        Me.lblControl36.Name = "lblControl36"
        Me.lblControl36.Size = New System.Drawing.Size(96, 24)
        Me.lblControl36.TabIndex = 39
        Me.lblControl36.Text = "Date added to list"
        '
        'lblControl34
        '
        Me.lblControl34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl34.Location = New System.Drawing.Point(304, 120)
        Me.lblControl34.Name = "lblControl34"
        Me.lblControl34.Size = New System.Drawing.Size(80, 16)
        Me.lblControl34.TabIndex = 38
        Me.lblControl34.Text = "Version"
        '
        'cboDocumentAuthor
        '
        Me.cboDocumentAuthor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDocumentAuthor.ItemHeight = 13
        Me.cboDocumentAuthor.Location = New System.Drawing.Point(112, 120)
        Me.cboDocumentAuthor.Name = "cboDocumentAuthor"
        Me.cboDocumentAuthor.Size = New System.Drawing.Size(168, 21)
        Me.cboDocumentAuthor.TabIndex = 4
        '
        'lblControl33
        '
        Me.lblControl33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl33.Location = New System.Drawing.Point(16, 120)
        Me.lblControl33.Name = "lblControl33"
        Me.lblControl33.Size = New System.Drawing.Size(80, 16)
        Me.lblControl33.TabIndex = 36
        Me.lblControl33.Text = "Author"
        '
        'btnFindDocument
        '
        Me.btnFindDocument.ForeColor = System.Drawing.Color.Blue
        Me.btnFindDocument.Location = New System.Drawing.Point(472, 24)
        Me.btnFindDocument.Name = "btnFindDocument"
        Me.btnFindDocument.Size = New System.Drawing.Size(64, 23)
        Me.btnFindDocument.TabIndex = 1
        Me.btnFindDocument.Text = "Find"
        '
        'lblControl31
        '
        Me.lblControl31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl31.Location = New System.Drawing.Point(16, 56)
        Me.lblControl31.Name = "lblControl31"
        Me.lblControl31.Size = New System.Drawing.Size(96, 23)
        Me.lblControl31.TabIndex = 35
        Me.lblControl31.Text = "Document path"
        '
        'txtDocumentPath
        '
        Me.txtDocumentPath.Location = New System.Drawing.Point(112, 56)
        Me.txtDocumentPath.MaxLength = 1000
        Me.txtDocumentPath.Name = "txtDocumentPath"
        Me.txtDocumentPath.ReadOnly = True
        Me.txtDocumentPath.Size = New System.Drawing.Size(536, 20)
        Me.txtDocumentPath.TabIndex = 2
        Me.txtDocumentPath.WordWrap = False
        '
        'txtDocumentName
        '
        Me.txtDocumentName.Location = New System.Drawing.Point(112, 24)
        Me.txtDocumentName.MaxLength = 400
        Me.txtDocumentName.Name = "txtDocumentName"
        Me.txtDocumentName.ReadOnly = True
        Me.txtDocumentName.Size = New System.Drawing.Size(336, 20)
        Me.txtDocumentName.TabIndex = 0
        Me.txtDocumentName.WordWrap = False
        '
        'txtDocumentDesc
        '
        Me.txtDocumentDesc.Location = New System.Drawing.Point(112, 88)
        Me.txtDocumentDesc.MaxLength = 200
        Me.txtDocumentDesc.Name = "txtDocumentDesc"
        Me.txtDocumentDesc.Size = New System.Drawing.Size(336, 20)
        Me.txtDocumentDesc.TabIndex = 3
        Me.txtDocumentDesc.WordWrap = False
        '
        'lblControl32
        '
        Me.lblControl32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl32.Location = New System.Drawing.Point(16, 88)
        Me.lblControl32.Name = "lblControl32"
        Me.lblControl32.Size = New System.Drawing.Size(80, 23)
        Me.lblControl32.TabIndex = 31
        Me.lblControl32.Text = "Description"
        '
        'lblControl30
        '
        Me.lblControl30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl30.Location = New System.Drawing.Point(16, 24)
        Me.lblControl30.Name = "lblControl30"
        Me.lblControl30.Size = New System.Drawing.Size(96, 24)
        Me.lblControl30.TabIndex = 29
        Me.lblControl30.Text = "Document name"
        '
        'txtDocumentId
        '
        Me.txtDocumentId.Location = New System.Drawing.Point(600, 24)
        Me.txtDocumentId.MaxLength = 5
        Me.txtDocumentId.Name = "txtDocumentId"
        Me.txtDocumentId.ReadOnly = True
        Me.txtDocumentId.Size = New System.Drawing.Size(40, 20)
        Me.txtDocumentId.TabIndex = 0
        Me.txtDocumentId.TabStop = False
        Me.txtDocumentId.Visible = False
        Me.txtDocumentId.WordWrap = False
        '
        'lvwDocuments
        '
        Me.lvwDocuments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcProgDocs1, Me.lvcProgDocs2, Me.lvcProgDocs3, Me.lvcProgDocs4, Me.lvcProgDocs5, Me.lvcProgDocs6, Me.lvcProgDocs7, Me.lvcProgDocs8})
        Me.lvwDocuments.FullRowSelect = True
        Me.lvwDocuments.GridLines = True
        Me.lvwDocuments.HideSelection = False
        Me.lvwDocuments.Location = New System.Drawing.Point(16, 12)
        Me.lvwDocuments.MultiSelect = False
        Me.lvwDocuments.Name = "lvwDocuments"
        Me.lvwDocuments.Size = New System.Drawing.Size(664, 292)
        Me.lvwDocuments.TabIndex = 5
        Me.lvwDocuments.Tag = "1"
        Me.lvwDocuments.UseCompatibleStateImageBehavior = False
        Me.lvwDocuments.View = System.Windows.Forms.View.Details
        '
        'lvcProgDocs1
        '
        Me.lvcProgDocs1.Text = "Name"
        Me.lvcProgDocs1.Width = 200
        '
        'lvcProgDocs2
        '
        Me.lvcProgDocs2.Text = "Type"
        Me.lvcProgDocs2.Width = 100
        '
        'lvcProgDocs3
        '
        Me.lvcProgDocs3.Text = "Author"
        Me.lvcProgDocs3.Width = 110
        '
        'lvcProgDocs4
        '
        Me.lvcProgDocs4.Text = "Version"
        '
        'lvcProgDocs5
        '
        Me.lvcProgDocs5.Text = "Document Date"
        Me.lvcProgDocs5.Width = 95
        '
        'lvcProgDocs6
        '
        Me.lvcProgDocs6.Text = "Date Added"
        Me.lvcProgDocs6.Width = 95
        '
        'lvcProgDocs7
        '
        Me.lvcProgDocs7.Text = "Description"
        Me.lvcProgDocs7.Width = 200
        '
        'lvcProgDocs8
        '
        Me.lvcProgDocs8.Text = "Path"
        Me.lvcProgDocs8.Width = 200
        '
        'MinITTabControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tabMinutesActions)
        Me.Name = "MinITTabControl"
        Me.Size = New System.Drawing.Size(716, 580)
        Me.tabMinutesActions.ResumeLayout(False)
        Me.tbpMinutes.ResumeLayout(False)
        Me.grpMinutesList.ResumeLayout(False)
        Me.grpMinutesDetails.ResumeLayout(False)
        Me.grpMinutesDetails.PerformLayout()
        Me.grpMeetingAttendees.ResumeLayout(False)
        Me.grpMeetingAttendees.PerformLayout()
        CType(Me.dtgMeetingAttendees, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMeetingSequenceDetails.ResumeLayout(False)
        Me.grpMeetingSequenceDetails.PerformLayout()
        Me.tbpActions.ResumeLayout(False)
        Me.grpActionDetails.ResumeLayout(False)
        Me.grpActionDetails.PerformLayout()
        CType(Me.dtgActionUpdates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpNotes.ResumeLayout(False)
        Me.grpSequenceNotes.ResumeLayout(False)
        Me.grpSequenceNotes.PerformLayout()
        Me.tbpDocuments.ResumeLayout(False)
        Me.grpDocuments.ResumeLayout(False)
        Me.grpDocuments.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
