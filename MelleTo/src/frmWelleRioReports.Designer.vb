Partial Class frmWelleRioReports

    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpReports As System.Windows.Forms.GroupBox
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblControl0 As System.Windows.Forms.Label
    Friend WithEvents lblControl1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWelleRioReports))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpReports = New System.Windows.Forms.GroupBox()
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker()
        Me.lblControl1 = New System.Windows.Forms.Label()
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker()
        Me.lblControl0 = New System.Windows.Forms.Label()
        Me.grpReports.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(224, 112)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(144, 112)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "Generate"
        '
        'grpReports
        '
        Me.grpReports.Controls.AddRange(New System.Windows.Forms.Control() {Me.dtpEndDate, Me.lblControl1, Me.dtpStartDate, Me.lblControl0})
        Me.grpReports.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpReports.Location = New System.Drawing.Point(8, 8)
        Me.grpReports.Name = "grpReports"
        Me.grpReports.Size = New System.Drawing.Size(288, 96)
        Me.grpReports.TabIndex = 0
        Me.grpReports.TabStop = False
        Me.grpReports.Text = "Select date range for report"
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Checked = False
        Me.dtpEndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEndDate.Location = New System.Drawing.Point(112, 56)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(88, 20)
        Me.dtpEndDate.TabIndex = 1
        Me.dtpEndDate.Value = New Date(2006, 1, 18, 0, 0, 0, 0)
        '
        'lblControl1
        '
        Me.lblControl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl1.Location = New System.Drawing.Point(16, 56)
        Me.lblControl1.Name = "lblControl1"
        Me.lblControl1.Size = New System.Drawing.Size(88, 16)
        Me.lblControl1.TabIndex = 46
        Me.lblControl1.Text = "End date"
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Checked = False
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpStartDate.Location = New System.Drawing.Point(112, 24)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(88, 20)
        Me.dtpStartDate.TabIndex = 0
        Me.dtpStartDate.Value = New Date(2006, 1, 18, 0, 0, 0, 0)
        '
        'lblControl0
        '
        Me.lblControl0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl0.Location = New System.Drawing.Point(16, 24)
        Me.lblControl0.Name = "lblControl0"
        Me.lblControl0.Size = New System.Drawing.Size(88, 16)
        Me.lblControl0.TabIndex = 44
        Me.lblControl0.Text = "Start date"
        '
        'frmWelleRioReports
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(304, 144)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpReports, Me.btnCancel, Me.btnOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(310, 176)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(310, 176)
        Me.Name = "frmWelleRioReports"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Meeting Reports Selection Criteria"
        Me.grpReports.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
