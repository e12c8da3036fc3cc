Partial Public Class frmMinITActivate
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblIntro = New System.Windows.Forms.Label
        Me.grpRegistration = New System.Windows.Forms.GroupBox
        Me.lblCompany = New System.Windows.Forms.Label
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.lblContact = New System.Windows.Forms.Label
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.lblEmail = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.lblMailTo = New System.Windows.Forms.Label
        Me.btnSendRequest = New System.Windows.Forms.Button
        Me.lblActivationKey = New System.Windows.Forms.Label
        Me.txtActivationKey = New System.Windows.Forms.TextBox
        Me.btnActivate = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpRegistration.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblIntro
        '
        Me.lblIntro.Location = New System.Drawing.Point(8, 8)
        Me.lblIntro.Name = "lblIntro"
        Me.lblIntro.Size = New System.Drawing.Size(360, 32)
        Me.lblIntro.Text = "welleRio has not been activated. Send an activation request, then enter the activation key you receive."
        '
        'grpRegistration
        '
        Me.grpRegistration.Controls.Add(Me.lblCompany)
        Me.grpRegistration.Controls.Add(Me.txtCompany)
        Me.grpRegistration.Controls.Add(Me.lblContact)
        Me.grpRegistration.Controls.Add(Me.txtContact)
        Me.grpRegistration.Controls.Add(Me.lblEmail)
        Me.grpRegistration.Controls.Add(Me.txtEmail)
        Me.grpRegistration.Controls.Add(Me.lblMailTo)
        Me.grpRegistration.Controls.Add(Me.btnSendRequest)
        Me.grpRegistration.Location = New System.Drawing.Point(8, 44)
        Me.grpRegistration.Name = "grpRegistration"
        Me.grpRegistration.Size = New System.Drawing.Size(360, 148)
        Me.grpRegistration.TabIndex = 0
        Me.grpRegistration.TabStop = False
        Me.grpRegistration.Text = "Registration Details"
        '
        'lblCompany
        '
        Me.lblCompany.Location = New System.Drawing.Point(8, 24)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(80, 16)
        Me.lblCompany.Text = "Company"
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(96, 20)
        Me.txtCompany.MaxLength = 30
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(250, 20)
        Me.txtCompany.TabIndex = 0
        '
        'lblContact
        '
        Me.lblContact.Location = New System.Drawing.Point(8, 50)
        Me.lblContact.Name = "lblContact"
        Me.lblContact.Size = New System.Drawing.Size(80, 16)
        Me.lblContact.Text = "User"
        '
        'txtContact
        '
        Me.txtContact.Location = New System.Drawing.Point(96, 46)
        Me.txtContact.MaxLength = 50
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(250, 20)
        Me.txtContact.TabIndex = 1
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(8, 76)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(80, 16)
        Me.lblEmail.Text = "Email"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(96, 72)
        Me.txtEmail.MaxLength = 100
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(250, 20)
        Me.txtEmail.TabIndex = 2
        '
        'lblMailTo
        '
        Me.lblMailTo.Location = New System.Drawing.Point(8, 100)
        Me.lblMailTo.Name = "lblMailTo"
        Me.lblMailTo.Size = New System.Drawing.Size(340, 16)
        '
        'btnSendRequest
        '
        Me.btnSendRequest.Location = New System.Drawing.Point(236, 118)
        Me.btnSendRequest.Name = "btnSendRequest"
        Me.btnSendRequest.Size = New System.Drawing.Size(110, 23)
        Me.btnSendRequest.TabIndex = 3
        Me.btnSendRequest.Text = "Send Request"
        '
        'lblActivationKey
        '
        Me.lblActivationKey.Location = New System.Drawing.Point(16, 206)
        Me.lblActivationKey.Name = "lblActivationKey"
        Me.lblActivationKey.Size = New System.Drawing.Size(80, 16)
        Me.lblActivationKey.Text = "Activation Key"
        '
        'txtActivationKey
        '
        Me.txtActivationKey.Location = New System.Drawing.Point(104, 202)
        Me.txtActivationKey.MaxLength = 50
        Me.txtActivationKey.Name = "txtActivationKey"
        Me.txtActivationKey.Size = New System.Drawing.Size(250, 20)
        Me.txtActivationKey.TabIndex = 1
        '
        'btnActivate
        '
        Me.btnActivate.Location = New System.Drawing.Point(208, 236)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.TabIndex = 2
        Me.btnActivate.Text = "Activate"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(288, 236)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'frmMinITActivate
        '
        Me.AcceptButton = Me.btnActivate
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(376, 268)
        Me.Controls.Add(Me.lblIntro)
        Me.Controls.Add(Me.grpRegistration)
        Me.Controls.Add(Me.lblActivationKey)
        Me.Controls.Add(Me.txtActivationKey)
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMinITActivate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "welleRio Activation"
        Me.grpRegistration.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblIntro As System.Windows.Forms.Label
    Friend WithEvents grpRegistration As System.Windows.Forms.GroupBox
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents lblContact As System.Windows.Forms.Label
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblMailTo As System.Windows.Forms.Label
    Friend WithEvents btnSendRequest As System.Windows.Forms.Button
    Friend WithEvents lblActivationKey As System.Windows.Forms.Label
    Friend WithEvents txtActivationKey As System.Windows.Forms.TextBox
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

#End Region

End Class
