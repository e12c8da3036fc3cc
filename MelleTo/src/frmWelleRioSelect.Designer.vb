<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWelleRioSelect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents rdoSelectOrganisation As System.Windows.Forms.RadioButton
    Friend WithEvents grpSelection As System.Windows.Forms.GroupBox
    Friend WithEvents rdoSelectProgramme As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSelectProject As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSelectInitiative As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSelectOther As System.Windows.Forms.RadioButton
    Friend WithEvents grpSelectedItem As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents txtSelectedItem As System.Windows.Forms.TextBox
    Friend WithEvents grpSelectedMinutes As System.Windows.Forms.GroupBox
    Friend WithEvents lvwColumn1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwColumn2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwColumn3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwScheduleSelect As System.Windows.Forms.ListView
    Friend WithEvents rdoSelectSubProject As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSelectSubProgramme As System.Windows.Forms.RadioButton
    Friend WithEvents ttpVelvidexMinutes As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWelleRioSelect))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.grpSelection = New System.Windows.Forms.GroupBox
        Me.rdoSelectOther = New System.Windows.Forms.RadioButton
        Me.rdoSelectSubProject = New System.Windows.Forms.RadioButton
        Me.rdoSelectSubProgramme = New System.Windows.Forms.RadioButton
        Me.rdoSelectInitiative = New System.Windows.Forms.RadioButton
        Me.rdoSelectProject = New System.Windows.Forms.RadioButton
        Me.rdoSelectProgramme = New System.Windows.Forms.RadioButton
        Me.rdoSelectOrganisation = New System.Windows.Forms.RadioButton
        Me.grpSelectedItem = New System.Windows.Forms.GroupBox
        Me.txtSelectedItem = New System.Windows.Forms.TextBox
        Me.btnSelect = New System.Windows.Forms.Button
        Me.grpSelectedMinutes = New System.Windows.Forms.GroupBox
        Me.lvwScheduleSelect = New System.Windows.Forms.ListView
        Me.lvwColumn1 = New System.Windows.Forms.ColumnHeader
        Me.lvwColumn2 = New System.Windows.Forms.ColumnHeader
        Me.lvwColumn3 = New System.Windows.Forms.ColumnHeader
        Me.ttpVelvidexMinutes = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpSelection.SuspendLayout()
        Me.grpSelectedItem.SuspendLayout()
        Me.grpSelectedMinutes.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(440, 344)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(360, 344)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'grpSelection
        '
        Me.grpSelection.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdoSelectOther, Me.rdoSelectSubProject, Me.rdoSelectSubProgramme, Me.rdoSelectInitiative, Me.rdoSelectProject, Me.rdoSelectProgramme, Me.rdoSelectOrganisation})
        Me.grpSelection.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpSelection.Location = New System.Drawing.Point(8, 8)
        Me.grpSelection.Name = "grpSelection"
        Me.grpSelection.Size = New System.Drawing.Size(504, 76)
        Me.grpSelection.TabIndex = 9
        Me.grpSelection.TabStop = False
        Me.grpSelection.Text = "Select / create minutes for one of the following"
        '
        'rdoSelectOther
        '
        Me.rdoSelectOther.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectOther.Location = New System.Drawing.Point(272, 48)
        Me.rdoSelectOther.Name = "rdoSelectOther"
        Me.rdoSelectOther.Size = New System.Drawing.Size(88, 16)
        Me.rdoSelectOther.TabIndex = 6
        Me.rdoSelectOther.Tag = "OTH"
        Me.rdoSelectOther.Text = "Other"
        Me.rdoSelectOther.Visible = False
        '
        'rdoSelectSubProject
        '
        Me.rdoSelectSubProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectSubProject.Location = New System.Drawing.Point(144, 48)
        Me.rdoSelectSubProject.Name = "rdoSelectSubProject"
        Me.rdoSelectSubProject.Size = New System.Drawing.Size(88, 16)
        Me.rdoSelectSubProject.TabIndex = 5
        Me.rdoSelectSubProject.Tag = "SPJ"
        Me.rdoSelectSubProject.Text = "Sub-Project"
        '
        'rdoSelectSubProgramme
        '
        Me.rdoSelectSubProgramme.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectSubProgramme.Location = New System.Drawing.Point(272, 24)
        Me.rdoSelectSubProgramme.Name = "rdoSelectSubProgramme"
        Me.rdoSelectSubProgramme.Size = New System.Drawing.Size(120, 16)
        Me.rdoSelectSubProgramme.TabIndex = 2
        Me.rdoSelectSubProgramme.Tag = "SPG"
        Me.rdoSelectSubProgramme.Text = "Sub-Programme"
        '
        'rdoSelectInitiative
        '
        Me.rdoSelectInitiative.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectInitiative.Location = New System.Drawing.Point(400, 24)
        Me.rdoSelectInitiative.Name = "rdoSelectInitiative"
        Me.rdoSelectInitiative.Size = New System.Drawing.Size(96, 16)
        Me.rdoSelectInitiative.TabIndex = 3
        Me.rdoSelectInitiative.Tag = "INI"
        Me.rdoSelectInitiative.Text = "Initiative"
        '
        'rdoSelectProject
        '
        Me.rdoSelectProject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectProject.Location = New System.Drawing.Point(16, 48)
        Me.rdoSelectProject.Name = "rdoSelectProject"
        Me.rdoSelectProject.Size = New System.Drawing.Size(72, 16)
        Me.rdoSelectProject.TabIndex = 4
        Me.rdoSelectProject.Tag = "PRJ"
        Me.rdoSelectProject.Text = "Project"
        '
        'rdoSelectProgramme
        '
        Me.rdoSelectProgramme.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectProgramme.Location = New System.Drawing.Point(144, 24)
        Me.rdoSelectProgramme.Name = "rdoSelectProgramme"
        Me.rdoSelectProgramme.Size = New System.Drawing.Size(96, 16)
        Me.rdoSelectProgramme.TabIndex = 1
        Me.rdoSelectProgramme.Tag = "PRG"
        Me.rdoSelectProgramme.Text = "Programme"
        '
        'rdoSelectOrganisation
        '
        Me.rdoSelectOrganisation.ForeColor = System.Drawing.SystemColors.ControlText
        Me.rdoSelectOrganisation.Location = New System.Drawing.Point(16, 24)
        Me.rdoSelectOrganisation.Name = "rdoSelectOrganisation"
        Me.rdoSelectOrganisation.Size = New System.Drawing.Size(120, 16)
        Me.rdoSelectOrganisation.TabIndex = 0
        Me.rdoSelectOrganisation.Tag = "ORG"
        Me.rdoSelectOrganisation.Text = "Organisation Level"
        '
        'grpSelectedItem
        '
        Me.grpSelectedItem.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtSelectedItem, Me.btnSelect})
        Me.grpSelectedItem.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpSelectedItem.Location = New System.Drawing.Point(8, 88)
        Me.grpSelectedItem.Name = "grpSelectedItem"
        Me.grpSelectedItem.Size = New System.Drawing.Size(504, 64)
        Me.grpSelectedItem.TabIndex = 10
        Me.grpSelectedItem.TabStop = False
        Me.grpSelectedItem.Text = "Selected"
        '
        'txtSelectedItem
        '
        Me.txtSelectedItem.Location = New System.Drawing.Point(16, 24)
        Me.txtSelectedItem.MaxLength = 200
        Me.txtSelectedItem.Name = "txtSelectedItem"
        Me.txtSelectedItem.ReadOnly = True
        Me.txtSelectedItem.Size = New System.Drawing.Size(368, 20)
        Me.txtSelectedItem.TabIndex = 0
        Me.txtSelectedItem.Text = ""
        '
        'btnSelect
        '
        Me.btnSelect.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnSelect.Location = New System.Drawing.Point(400, 23)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(72, 23)
        Me.btnSelect.TabIndex = 1
        Me.btnSelect.Text = "Select"
        '
        'grpSelectedMinutes
        '
        Me.grpSelectedMinutes.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwScheduleSelect})
        Me.grpSelectedMinutes.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpSelectedMinutes.Location = New System.Drawing.Point(8, 156)
        Me.grpSelectedMinutes.Name = "grpSelectedMinutes"
        Me.grpSelectedMinutes.Size = New System.Drawing.Size(504, 176)
        Me.grpSelectedMinutes.TabIndex = 11
        Me.grpSelectedMinutes.TabStop = False
        Me.grpSelectedMinutes.Text = "Current Meeting Schedules for Selected"
        '
        'lvwScheduleSelect
        '
        Me.lvwScheduleSelect.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwColumn1, Me.lvwColumn2, Me.lvwColumn3})
        Me.lvwScheduleSelect.FullRowSelect = True
        Me.lvwScheduleSelect.GridLines = True
        Me.lvwScheduleSelect.HideSelection = False
        Me.lvwScheduleSelect.Location = New System.Drawing.Point(16, 16)
        Me.lvwScheduleSelect.MultiSelect = False
        Me.lvwScheduleSelect.Name = "lvwScheduleSelect"
        Me.lvwScheduleSelect.Size = New System.Drawing.Size(472, 152)
        Me.lvwScheduleSelect.TabIndex = 0
        Me.lvwScheduleSelect.View = System.Windows.Forms.View.Details
        '
        'lvwColumn1
        '
        Me.lvwColumn1.Text = "Meeting Title"
        Me.lvwColumn1.Width = 330
        '
        'lvwColumn2
        '
        Me.lvwColumn2.Text = "Frequency"
        Me.lvwColumn2.Width = 120
        '
        'lvwColumn3
        '
        Me.lvwColumn3.Text = "Next Meeting"
        Me.lvwColumn3.Width = 0
        '
        'frmWelleRioSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(522, 376)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpSelectedMinutes, Me.grpSelectedItem, Me.grpSelection, Me.btnCancel, Me.btnOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWelleRioSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Velvidex Minutes Selection"
        Me.grpSelection.ResumeLayout(False)
        Me.grpSelectedItem.ResumeLayout(False)
        Me.grpSelectedMinutes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
