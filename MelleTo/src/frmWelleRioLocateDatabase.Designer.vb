Partial Class frmWelleRioLocateDatabase

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents btnCancel As System.Windows.Forms.Button

	Friend WithEvents grpLicense As System.Windows.Forms.GroupBox

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnFindDatabase As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWelleRioLocateDatabase))
		Me.btnCancel = New System.Windows.Forms.Button
		Me.grpLicense = New System.Windows.Forms.GroupBox
		Me.btnFindDatabase = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.grpLicense.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnCancel.Location = New System.Drawing.Point(246, 76)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(64, 23)
		Me.btnCancel.TabIndex = 4
		Me.btnCancel.Text = "Cancel"
		'
		'grpLicense
		'
		Me.grpLicense.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnFindDatabase})
		Me.grpLicense.Location = New System.Drawing.Point(7, 8)
		Me.grpLicense.Name = "grpLicense"
		Me.grpLicense.Size = New System.Drawing.Size(304, 62)
		Me.grpLicense.TabIndex = 3
		Me.grpLicense.TabStop = False
		'
		'btnFindDatabase
		'
		Me.btnFindDatabase.BackColor = System.Drawing.SystemColors.Control
		Me.btnFindDatabase.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnFindDatabase.Location = New System.Drawing.Point(76, 21)
		Me.btnFindDatabase.Name = "btnFindDatabase"
		Me.btnFindDatabase.Size = New System.Drawing.Size(160, 23)
		Me.btnFindDatabase.TabIndex = 2
		Me.btnFindDatabase.Text = "Locate welleRio Database"
		'
		'btnOK
		'
		Me.btnOK.Enabled = False
		Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnOK.Location = New System.Drawing.Point(160, 76)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(72, 23)
		Me.btnOK.TabIndex = 5
		Me.btnOK.Text = "OK"
		Me.btnOK.Visible = False
		'
		'frmWelleRioLocateDatabase
		'
		Me.AcceptButton = Me.btnFindDatabase
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(320, 104)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCancel, Me.grpLicense, Me.btnOK})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmWelleRioLocateDatabase"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "WelleRio Database Connection"
		Me.grpLicense.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
