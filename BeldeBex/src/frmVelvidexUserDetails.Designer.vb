<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmVelvidexUserDetails
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents grpFieldHeader As System.Windows.Forms.GroupBox
    Friend WithEvents lblControl12 As System.Windows.Forms.Label
    Friend WithEvents lblControl4 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents lblControl29 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents cboAccessLevel As System.Windows.Forms.ComboBox
    Friend WithEvents chkRestricted As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPersonnelName As System.Windows.Forms.TextBox
    Friend WithEvents btnPersonnelLink As System.Windows.Forms.Button
    Friend WithEvents btnClearPassword As System.Windows.Forms.Button
    Friend WithEvents txtSurname As System.Windows.Forms.TextBox
    Friend WithEvents txtForenames As System.Windows.Forms.TextBox
    Friend WithEvents chkDisabled As System.Windows.Forms.CheckBox
    Friend WithEvents btnSetAccess As System.Windows.Forms.Button
    Friend WithEvents btnViewPerson As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmVelvidexUserDetails))
		Me.grpFieldHeader = New System.Windows.Forms.GroupBox
		Me.btnViewPerson = New System.Windows.Forms.Button
		Me.btnSetAccess = New System.Windows.Forms.Button
		Me.chkDisabled = New System.Windows.Forms.CheckBox
		Me.txtForenames = New System.Windows.Forms.TextBox
		Me.txtSurname = New System.Windows.Forms.TextBox
		Me.btnClearPassword = New System.Windows.Forms.Button
		Me.btnPersonnelLink = New System.Windows.Forms.Button
		Me.chkRestricted = New System.Windows.Forms.CheckBox
		Me.cboAccessLevel = New System.Windows.Forms.ComboBox
		Me.lblControl29 = New System.Windows.Forms.Label
		Me.txtPassword = New System.Windows.Forms.TextBox
		Me.lblControl12 = New System.Windows.Forms.Label
		Me.txtUsername = New System.Windows.Forms.TextBox
		Me.lblControl4 = New System.Windows.Forms.Label
		Me.txtPersonnelName = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtUserId = New System.Windows.Forms.TextBox
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.grpFieldHeader.SuspendLayout()
		Me.SuspendLayout()
		'
		'grpFieldHeader
		'
		Me.grpFieldHeader.BackColor = System.Drawing.SystemColors.Control
		Me.grpFieldHeader.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnViewPerson, Me.btnSetAccess, Me.chkDisabled, Me.txtForenames, Me.txtSurname, Me.btnClearPassword, Me.btnPersonnelLink, Me.chkRestricted, Me.cboAccessLevel, Me.lblControl29, Me.txtPassword, Me.lblControl12, Me.txtUsername, Me.lblControl4, Me.txtPersonnelName, Me.Label1})
		Me.grpFieldHeader.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.grpFieldHeader.Location = New System.Drawing.Point(8, 8)
		Me.grpFieldHeader.Name = "grpFieldHeader"
		Me.grpFieldHeader.Size = New System.Drawing.Size(328, 264)
		Me.grpFieldHeader.TabIndex = 0
		Me.grpFieldHeader.TabStop = False
		Me.grpFieldHeader.Text = "User Details"
		'
		'btnViewPerson
		'
		Me.btnViewPerson.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnViewPerson.Location = New System.Drawing.Point(104, 228)
		Me.btnViewPerson.Name = "btnViewPerson"
		Me.btnViewPerson.Size = New System.Drawing.Size(104, 23)
		Me.btnViewPerson.TabIndex = 8
		Me.btnViewPerson.Text = "Personnel Details"
		'
		'btnSetAccess
		'
		Me.btnSetAccess.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnSetAccess.Location = New System.Drawing.Point(136, 140)
		Me.btnSetAccess.Name = "btnSetAccess"
		Me.btnSetAccess.Size = New System.Drawing.Size(104, 23)
		Me.btnSetAccess.TabIndex = 6
		Me.btnSetAccess.Text = "Set Access"
		Me.btnSetAccess.Visible = False
		'
		'chkDisabled
		'
		Me.chkDisabled.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkDisabled.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkDisabled.Location = New System.Drawing.Point(240, 80)
		Me.chkDisabled.Name = "chkDisabled"
		Me.chkDisabled.Size = New System.Drawing.Size(72, 24)
		Me.chkDisabled.TabIndex = 3
		Me.chkDisabled.Text = "Disabled"
		'
		'txtForenames
		'
		Me.txtForenames.Location = New System.Drawing.Point(264, 112)
		Me.txtForenames.MaxLength = 100
		Me.txtForenames.Name = "txtForenames"
		Me.txtForenames.ReadOnly = True
		Me.txtForenames.Size = New System.Drawing.Size(28, 20)
		Me.txtForenames.TabIndex = 61
		Me.txtForenames.Text = ""
		Me.txtForenames.Visible = False
		'
		'txtSurname
		'
		Me.txtSurname.Location = New System.Drawing.Point(232, 112)
		Me.txtSurname.MaxLength = 100
		Me.txtSurname.Name = "txtSurname"
		Me.txtSurname.ReadOnly = True
		Me.txtSurname.Size = New System.Drawing.Size(28, 20)
		Me.txtSurname.TabIndex = 60
		Me.txtSurname.Text = ""
		Me.txtSurname.Visible = False
		'
		'btnClearPassword
		'
		Me.btnClearPassword.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnClearPassword.Location = New System.Drawing.Point(104, 80)
		Me.btnClearPassword.Name = "btnClearPassword"
		Me.btnClearPassword.Size = New System.Drawing.Size(104, 23)
		Me.btnClearPassword.TabIndex = 2
		Me.btnClearPassword.Text = "Clear Password"
		'
		'btnPersonnelLink
		'
		Me.btnPersonnelLink.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnPersonnelLink.Location = New System.Drawing.Point(104, 168)
		Me.btnPersonnelLink.Name = "btnPersonnelLink"
		Me.btnPersonnelLink.Size = New System.Drawing.Size(104, 23)
		Me.btnPersonnelLink.TabIndex = 6
		Me.btnPersonnelLink.Text = "Personnel Link"
		Me.btnPersonnelLink.Visible = False
		'
		'chkRestricted
		'
		Me.chkRestricted.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkRestricted.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkRestricted.Location = New System.Drawing.Point(16, 136)
		Me.chkRestricted.Name = "chkRestricted"
		Me.chkRestricted.Size = New System.Drawing.Size(102, 32)
		Me.chkRestricted.TabIndex = 5
		Me.chkRestricted.Text = "Restricted"
		Me.chkRestricted.Visible = False
		'
		'cboAccessLevel
		'
		Me.cboAccessLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboAccessLevel.ItemHeight = 13
		Me.cboAccessLevel.Location = New System.Drawing.Point(104, 112)
		Me.cboAccessLevel.Name = "cboAccessLevel"
		Me.cboAccessLevel.Size = New System.Drawing.Size(106, 21)
		Me.cboAccessLevel.TabIndex = 4
		'
		'lblControl29
		'
		Me.lblControl29.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblControl29.Location = New System.Drawing.Point(16, 112)
		Me.lblControl29.Name = "lblControl29"
		Me.lblControl29.Size = New System.Drawing.Size(80, 23)
		Me.lblControl29.TabIndex = 55
		Me.lblControl29.Text = "Account type"
		'
		'txtPassword
		'
		Me.txtPassword.Location = New System.Drawing.Point(104, 56)
		Me.txtPassword.MaxLength = 50
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.Size = New System.Drawing.Size(208, 20)
		Me.txtPassword.TabIndex = 1
		Me.txtPassword.Text = ""
		'
		'lblControl12
		'
		Me.lblControl12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblControl12.Location = New System.Drawing.Point(16, 56)
		Me.lblControl12.Name = "lblControl12"
		Me.lblControl12.Size = New System.Drawing.Size(80, 16)
		Me.lblControl12.TabIndex = 53
		Me.lblControl12.Text = "Password"
		'
		'txtUsername
		'
		Me.txtUsername.Location = New System.Drawing.Point(104, 24)
		Me.txtUsername.MaxLength = 50
		Me.txtUsername.Name = "txtUsername"
		Me.txtUsername.Size = New System.Drawing.Size(208, 20)
		Me.txtUsername.TabIndex = 0
		Me.txtUsername.Text = ""
		'
		'lblControl4
		'
		Me.lblControl4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblControl4.Location = New System.Drawing.Point(16, 24)
		Me.lblControl4.Name = "lblControl4"
		Me.lblControl4.Size = New System.Drawing.Size(80, 16)
		Me.lblControl4.TabIndex = 39
		Me.lblControl4.Text = "User name"
		'
		'txtPersonnelName
		'
		Me.txtPersonnelName.Location = New System.Drawing.Point(104, 200)
		Me.txtPersonnelName.MaxLength = 200
		Me.txtPersonnelName.Name = "txtPersonnelName"
		Me.txtPersonnelName.ReadOnly = True
		Me.txtPersonnelName.Size = New System.Drawing.Size(208, 20)
		Me.txtPersonnelName.TabIndex = 7
		Me.txtPersonnelName.Text = ""
		'
		'Label1
		'
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(16, 200)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(96, 16)
		Me.Label1.TabIndex = 59
		Me.Label1.Text = "Personnel record"
		'
		'txtUserId
		'
		Me.txtUserId.Location = New System.Drawing.Point(24, 280)
		Me.txtUserId.MaxLength = 30
		Me.txtUserId.Name = "txtUserId"
		Me.txtUserId.ReadOnly = True
		Me.txtUserId.Size = New System.Drawing.Size(32, 20)
		Me.txtUserId.TabIndex = 55
		Me.txtUserId.Text = ""
		Me.txtUserId.Visible = False
		'
		'btnOK
		'
		Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnOK.Location = New System.Drawing.Point(176, 280)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.TabIndex = 1
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
		Me.btnCancel.Location = New System.Drawing.Point(260, 280)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.TabIndex = 2
		Me.btnCancel.Text = "Cancel"
		'
		'frmVelvidexUserDetails
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(346, 312)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpFieldHeader, Me.btnOK, Me.btnCancel, Me.txtUserId})
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmVelvidexUserDetails"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "User Details"
		Me.grpFieldHeader.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
