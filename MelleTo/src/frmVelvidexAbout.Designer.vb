<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVelvidexAbout
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents lblControl4 As System.Windows.Forms.Label
	Friend WithEvents lblControl5 As System.Windows.Forms.Label
	Friend WithEvents grpLine1 As System.Windows.Forms.GroupBox
	Friend WithEvents lblControl1 As System.Windows.Forms.Label
	Friend WithEvents lblControlVersion As System.Windows.Forms.Label
	Friend WithEvents grpAboutLicense As System.Windows.Forms.GroupBox
	Friend WithEvents lblControl3 As System.Windows.Forms.Label
	Friend WithEvents lblLicence As System.Windows.Forms.Label
	Friend WithEvents lblControl6 As System.Windows.Forms.Label
	Friend WithEvents btnLicense As System.Windows.Forms.Button
	Friend WithEvents btnFindDatabase As System.Windows.Forms.Button
	Friend WithEvents lblLicenceCompany As System.Windows.Forms.Label
	Friend WithEvents btnLicenceCompany As System.Windows.Forms.Button
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmVelvidexAbout))
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblControl4 = New System.Windows.Forms.Label
        Me.lblControl5 = New System.Windows.Forms.Label
        Me.grpLine1 = New System.Windows.Forms.GroupBox
        Me.lblControl1 = New System.Windows.Forms.Label
        Me.lblControlVersion = New System.Windows.Forms.Label
        Me.grpAboutLicense = New System.Windows.Forms.GroupBox
        Me.btnLicenceCompany = New System.Windows.Forms.Button
        Me.lblLicenceCompany = New System.Windows.Forms.Label
        Me.lblControl3 = New System.Windows.Forms.Label
        Me.lblLicence = New System.Windows.Forms.Label
        Me.lblControl6 = New System.Windows.Forms.Label
        Me.btnLicense = New System.Windows.Forms.Button
        Me.btnFindDatabase = New System.Windows.Forms.Button
        Me.grpAboutLicense.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(240, 160)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'lblControl4
        '
        Me.lblControl4.Location = New System.Drawing.Point(0, 196)
        Me.lblControl4.Name = "lblControl4"
        Me.lblControl4.Size = New System.Drawing.Size(160, 16)
        Me.lblControl4.TabIndex = 2
        Me.lblControl4.Text = "Lornero welleRio"
        '
        'lblControl5
        '
        Me.lblControl5.Location = New System.Drawing.Point(168, 196)
        Me.lblControl5.Name = "lblControl5"
        Me.lblControl5.Size = New System.Drawing.Size(152, 16)
        Me.lblControl5.TabIndex = 3
        Me.lblControl5.Text = "Lornero Limited."
        Me.lblControl5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpLine1
        '
        Me.grpLine1.Location = New System.Drawing.Point(0, 192)
        Me.grpLine1.Name = "grpLine1"
        Me.grpLine1.Size = New System.Drawing.Size(328, 2)
        Me.grpLine1.TabIndex = 5
        Me.grpLine1.TabStop = False
        '
        'lblControl1
        '
        Me.lblControl1.Location = New System.Drawing.Point(8, 8)
        Me.lblControl1.Name = "lblControl1"
        Me.lblControl1.Size = New System.Drawing.Size(232, 16)
        Me.lblControl1.TabIndex = 6
        Me.lblControl1.Text = "Lornero welleRio Software"
        '
        'lblControlVersion
        '
        Me.lblControlVersion.Location = New System.Drawing.Point(208, 8)
        Me.lblControlVersion.Name = "lblControlVersion"
        Me.lblControlVersion.Size = New System.Drawing.Size(104, 16)
        Me.lblControlVersion.TabIndex = 8
        Me.lblControlVersion.Text = "Version 1.0.0"
        Me.lblControlVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpAboutLicense
        '
        Me.grpAboutLicense.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnLicenceCompany, Me.lblLicenceCompany})
        Me.grpAboutLicense.Location = New System.Drawing.Point(16, 72)
        Me.grpAboutLicense.Name = "grpAboutLicense"
        Me.grpAboutLicense.Size = New System.Drawing.Size(288, 48)
        Me.grpAboutLicense.TabIndex = 9
        Me.grpAboutLicense.TabStop = False
        '
        'btnLicenceCompany
        '
        Me.btnLicenceCompany.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnLicenceCompany.Location = New System.Drawing.Point(48, 15)
        Me.btnLicenceCompany.Name = "btnLicenceCompany"
        Me.btnLicenceCompany.Size = New System.Drawing.Size(192, 23)
        Me.btnLicenceCompany.TabIndex = 0
        Me.btnLicenceCompany.Text = "Please enter license holder details"
        Me.btnLicenceCompany.Visible = False
        '
        'lblLicenceCompany
        '
        Me.lblLicenceCompany.Location = New System.Drawing.Point(8, 16)
        Me.lblLicenceCompany.Name = "lblLicenceCompany"
        Me.lblLicenceCompany.Size = New System.Drawing.Size(272, 16)
        Me.lblLicenceCompany.TabIndex = 0
        Me.lblLicenceCompany.Visible = False
        '
        'lblControl3
        '
        Me.lblControl3.Location = New System.Drawing.Point(8, 56)
        Me.lblControl3.Name = "lblControl3"
        Me.lblControl3.Size = New System.Drawing.Size(216, 23)
        Me.lblControl3.TabIndex = 10
        Me.lblControl3.Text = "This product is licensed to :"
        '
        'lblLicence
        '
        Me.lblLicence.BackColor = System.Drawing.SystemColors.Window
        Me.lblLicence.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLicence.Location = New System.Drawing.Point(16, 120)
        Me.lblLicence.Name = "lblLicence"
        Me.lblLicence.Size = New System.Drawing.Size(288, 16)
        Me.lblLicence.TabIndex = 11
        Me.lblLicence.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblLicence.Visible = False
        '
        'lblControl6
        '
        Me.lblControl6.Location = New System.Drawing.Point(8, 32)
        Me.lblControl6.Name = "lblControl6"
        Me.lblControl6.Size = New System.Drawing.Size(304, 16)
        Me.lblControl6.TabIndex = 12
        Me.lblControl6.Text = "Copyright (C) Lornero Limited 2007"
        '
        'btnLicense
        '
        Me.btnLicense.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnLicense.Location = New System.Drawing.Point(16, 160)
        Me.btnLicense.Name = "btnLicense"
        Me.btnLicense.Size = New System.Drawing.Size(104, 23)
        Me.btnLicense.TabIndex = 1
        Me.btnLicense.Text = "Enter License Key"
        Me.btnLicense.Visible = False
        '
        'btnFindDatabase
        '
        Me.btnFindDatabase.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnFindDatabase.Location = New System.Drawing.Point(128, 160)
        Me.btnFindDatabase.Name = "btnFindDatabase"
        Me.btnFindDatabase.Size = New System.Drawing.Size(104, 23)
        Me.btnFindDatabase.TabIndex = 2
        Me.btnFindDatabase.Text = "Locate Database"
        Me.btnFindDatabase.Visible = False
        '
        'frmVelvidexAbout
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(320, 212)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnFindDatabase, Me.btnLicense, Me.lblControl6, Me.lblLicence, Me.grpAboutLicense, Me.lblControlVersion, Me.lblControl1, Me.grpLine1, Me.lblControl5, Me.lblControl4, Me.btnOK, Me.lblControl3})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(326, 244)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(326, 244)
        Me.Name = "frmVelvidexAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "About welleRio"
        Me.grpAboutLicense.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
