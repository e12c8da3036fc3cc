Partial Public Class frmWelleRioLogin
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWelleRioLogin))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.grpVelvidexLogin = New System.Windows.Forms.GroupBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.lblControl2 = New System.Windows.Forms.Label
        Me.lblControl1 = New System.Windows.Forms.Label
        Me.txtApplication = New System.Windows.Forms.TextBox
        Me.ttpVelvidexLogin = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpVelvidexLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(208, 136)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(128, 136)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'grpVelvidexLogin
        '
        Me.grpVelvidexLogin.Controls.Add(Me.txtPassword)
        Me.grpVelvidexLogin.Controls.Add(Me.txtUsername)
        Me.grpVelvidexLogin.Controls.Add(Me.lblControl2)
        Me.grpVelvidexLogin.Controls.Add(Me.lblControl1)
        Me.grpVelvidexLogin.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpVelvidexLogin.Location = New System.Drawing.Point(8, 8)
        Me.grpVelvidexLogin.Name = "grpVelvidexLogin"
        Me.grpVelvidexLogin.Size = New System.Drawing.Size(280, 120)
        Me.grpVelvidexLogin.TabIndex = 0
        Me.grpVelvidexLogin.TabStop = False
        Me.grpVelvidexLogin.Text = "User Details"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(96, 72)
        Me.txtPassword.MaxLength = 20
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(144, 20)
        Me.txtPassword.TabIndex = 1
        Me.txtPassword.Text = ""
        Me.ttpVelvidexLogin.SetToolTip(Me.txtPassword, "Enter your password for this user account")
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(96, 32)
        Me.txtUsername.MaxLength = 30
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(144, 20)
        Me.txtUsername.TabIndex = 0
        Me.txtUsername.Text = ""
        Me.ttpVelvidexLogin.SetToolTip(Me.txtUsername, "Please enter your username for welleRio")
        '
        'lblControl2
        '
        Me.lblControl2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblControl2.Location = New System.Drawing.Point(16, 72)
        Me.lblControl2.Name = "lblControl2"
        Me.lblControl2.TabIndex = 3
        Me.lblControl2.Text = "Password"
        '
        'lblControl1
        '
        Me.lblControl1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblControl1.Location = New System.Drawing.Point(16, 32)
        Me.lblControl1.Name = "lblControl1"
        Me.lblControl1.TabIndex = 2
        Me.lblControl1.Text = "Username"
        '
        'txtApplication
        '
        Me.txtApplication.Location = New System.Drawing.Point(16, 136)
        Me.txtApplication.MaxLength = 100
        Me.txtApplication.Name = "txtApplication"
        Me.txtApplication.ReadOnly = True
        Me.txtApplication.Size = New System.Drawing.Size(80, 20)
        Me.txtApplication.TabIndex = 3
        Me.txtApplication.Text = ""
        Me.txtApplication.Visible = False
        '
        'frmWelleRioLogin
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(298, 168)
        Me.Controls.Add(Me.txtApplication)
        Me.Controls.Add(Me.grpVelvidexLogin)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWelleRioLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "welleRio Login"
        Me.grpVelvidexLogin.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblControl1 As System.Windows.Forms.Label
    Friend WithEvents lblControl2 As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtApplication As System.Windows.Forms.TextBox
    Friend WithEvents grpVelvidexLogin As System.Windows.Forms.GroupBox
    Friend WithEvents ttpVelvidexLogin As System.Windows.Forms.ToolTip
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
#End Region

End Class
