Option Strict Off
Option Explicit On

Partial Class frmProgSelect
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.grpProgSelect = New System.Windows.Forms.GroupBox
		Me.lvwProgSelect = New System.Windows.Forms.ListView
		Me.lvwColumn1 = New System.Windows.Forms.ColumnHeader
		Me.lvwColumn2 = New System.Windows.Forms.ColumnHeader
		Me.grpProgSelect.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnOK
		'
		Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnOK.Location = New System.Drawing.Point(396, 236)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.TabIndex = 0
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnCancel.Location = New System.Drawing.Point(476, 236)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.TabIndex = 1
		Me.btnCancel.Text = "Cancel"
		'
		'grpProgSelect
		'
		Me.grpProgSelect.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwProgSelect})
		Me.grpProgSelect.Location = New System.Drawing.Point(9, 8)
		Me.grpProgSelect.Name = "grpProgSelect"
		Me.grpProgSelect.Size = New System.Drawing.Size(544, 220)
		Me.grpProgSelect.TabIndex = 5
		Me.grpProgSelect.TabStop = False
		'
		'lvwProgSelect
		'
		Me.lvwProgSelect.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwColumn1, Me.lvwColumn2})
		Me.lvwProgSelect.FullRowSelect = True
		Me.lvwProgSelect.HideSelection = False
		Me.lvwProgSelect.Location = New System.Drawing.Point(8, 16)
		Me.lvwProgSelect.MultiSelect = False
		Me.lvwProgSelect.Name = "lvwProgSelect"
		Me.lvwProgSelect.Size = New System.Drawing.Size(528, 192)
		Me.lvwProgSelect.TabIndex = 2
		Me.lvwProgSelect.View = System.Windows.Forms.View.Details
		'
		'lvwColumn1
		'
		Me.lvwColumn1.Text = "Ref."
		Me.lvwColumn1.Width = 105
		'
		'lvwColumn2
		'
		Me.lvwColumn2.Text = "Name"
		Me.lvwColumn2.Width = 400
		'
		'frmProgSelect
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(566, 302)
		Me.ControlBox = False
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpProgSelect, Me.btnCancel, Me.btnOK})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MaximumSize = New System.Drawing.Size(568, 304)
		Me.MinimizeBox = False
		Me.MinimumSize = New System.Drawing.Size(568, 304)
		Me.Name = "frmProgSelect"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Programme Selection"
		Me.grpProgSelect.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents lvwProgSelect As System.Windows.Forms.ListView
	Friend WithEvents lvwColumn1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents lvwColumn2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents grpProgSelect As System.Windows.Forms.GroupBox
#End Region
End Class
