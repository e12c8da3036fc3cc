<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVelvidexAuditTrail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents grpProgSelect As System.Windows.Forms.GroupBox
    Friend WithEvents lvwColumn1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwColumn2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwColumn3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblControl38 As System.Windows.Forms.Label
    Friend WithEvents lvwColumn4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwColumn5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwColumn6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents dtpAuditDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents lvwAuditTrail As System.Windows.Forms.ListView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmVelvidexAuditTrail))
        Me.grpProgSelect = New System.Windows.Forms.GroupBox
        Me.lvwAuditTrail = New System.Windows.Forms.ListView
        Me.lvwColumn1 = New System.Windows.Forms.ColumnHeader
        Me.lvwColumn2 = New System.Windows.Forms.ColumnHeader
        Me.lvwColumn3 = New System.Windows.Forms.ColumnHeader
        Me.lvwColumn4 = New System.Windows.Forms.ColumnHeader
        Me.lvwColumn5 = New System.Windows.Forms.ColumnHeader
        Me.lvwColumn6 = New System.Windows.Forms.ColumnHeader
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblControl38 = New System.Windows.Forms.Label
        Me.dtpAuditDate = New System.Windows.Forms.DateTimePicker
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.grpProgSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpProgSelect
        '
        Me.grpProgSelect.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwAuditTrail})
        Me.grpProgSelect.Location = New System.Drawing.Point(8, 32)
        Me.grpProgSelect.Name = "grpProgSelect"
        Me.grpProgSelect.Size = New System.Drawing.Size(648, 296)
        Me.grpProgSelect.TabIndex = 1
        Me.grpProgSelect.TabStop = False
        '
        'lvwAuditTrail
        '
        Me.lvwAuditTrail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwColumn1, Me.lvwColumn2, Me.lvwColumn3, Me.lvwColumn4, Me.lvwColumn5, Me.lvwColumn6})
        Me.lvwAuditTrail.FullRowSelect = True
        Me.lvwAuditTrail.GridLines = True
        Me.lvwAuditTrail.HideSelection = False
        Me.lvwAuditTrail.Location = New System.Drawing.Point(8, 16)
        Me.lvwAuditTrail.MultiSelect = False
        Me.lvwAuditTrail.Name = "lvwAuditTrail"
        Me.lvwAuditTrail.Size = New System.Drawing.Size(628, 272)
        Me.lvwAuditTrail.TabIndex = 2
        Me.lvwAuditTrail.View = System.Windows.Forms.View.Details
        '
        'lvwColumn1
        '
        Me.lvwColumn1.Text = "Date"
        Me.lvwColumn1.Width = 80
        '
        'lvwColumn2
        '
        Me.lvwColumn2.Text = "Time"
        Me.lvwColumn2.Width = 50
        '
        'lvwColumn3
        '
        Me.lvwColumn3.Text = "Record Type"
        Me.lvwColumn3.Width = 120
        '
        'lvwColumn4
        '
        Me.lvwColumn4.Text = "User"
        Me.lvwColumn4.Width = 100
        '
        'lvwColumn5
        '
        Me.lvwColumn5.Text = "Function"
        Me.lvwColumn5.Width = 70
        '
        'lvwColumn6
        '
        Me.lvwColumn6.Text = "Details"
        Me.lvwColumn6.Width = 500
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(580, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(500, 336)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'lblControl38
        '
        Me.lblControl38.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblControl38.Location = New System.Drawing.Point(8, 8)
        Me.lblControl38.Name = "lblControl38"
        Me.lblControl38.Size = New System.Drawing.Size(208, 16)
        Me.lblControl38.TabIndex = 45
        Me.lblControl38.Text = "Audit Trail Records For Selected Date"
        '
        'dtpAuditDate
        '
        Me.dtpAuditDate.Checked = False
        Me.dtpAuditDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAuditDate.Location = New System.Drawing.Point(216, 8)
        Me.dtpAuditDate.Name = "dtpAuditDate"
        Me.dtpAuditDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpAuditDate.TabIndex = 0
        Me.dtpAuditDate.Value = New Date(2006, 2, 13, 0, 0, 0, 0)
        '
        'btnRefresh
        '
        Me.btnRefresh.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnRefresh.Location = New System.Drawing.Point(8, 336)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.TabIndex = 46
        Me.btnRefresh.Text = "Refresh"
        '
        'frmVelvidexAuditTrail
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(666, 368)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnRefresh, Me.dtpAuditDate, Me.lblControl38, Me.grpProgSelect, Me.btnCancel, Me.btnOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVelvidexAuditTrail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Audit Trail"
        Me.grpProgSelect.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
