<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWelleRioLicenceEntry
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtLicense1 As System.Windows.Forms.TextBox
    Friend WithEvents grpLicense As System.Windows.Forms.GroupBox
    Friend WithEvents lblControl1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtLicense2 As System.Windows.Forms.TextBox
    Friend WithEvents txtLicense3 As System.Windows.Forms.TextBox
    Friend WithEvents txtLicense4 As System.Windows.Forms.TextBox
    Friend WithEvents txtLicense5 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWelleRioLicenceEntry))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtLicense1 = New System.Windows.Forms.TextBox()
        Me.txtLicense2 = New System.Windows.Forms.TextBox()
        Me.txtLicense3 = New System.Windows.Forms.TextBox()
        Me.txtLicense4 = New System.Windows.Forms.TextBox()
        Me.txtLicense5 = New System.Windows.Forms.TextBox()
        Me.grpLicense = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblControl1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpLicense.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(144, 80)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'txtLicense1
        '
        Me.txtLicense1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicense1.Location = New System.Drawing.Point(16, 24)
        Me.txtLicense1.MaxLength = 2
        Me.txtLicense1.Name = "txtLicense1"
        Me.txtLicense1.Size = New System.Drawing.Size(24, 20)
        Me.txtLicense1.TabIndex = 0
        Me.txtLicense1.Text = ""
        '
        'txtLicense2
        '
        Me.txtLicense2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicense2.Location = New System.Drawing.Point(48, 24)
        Me.txtLicense2.MaxLength = 5
        Me.txtLicense2.Name = "txtLicense2"
        Me.txtLicense2.Size = New System.Drawing.Size(48, 20)
        Me.txtLicense2.TabIndex = 1
        Me.txtLicense2.Text = ""
        '
        'txtLicense3
        '
        Me.txtLicense3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicense3.Location = New System.Drawing.Point(104, 24)
        Me.txtLicense3.MaxLength = 5
        Me.txtLicense3.Name = "txtLicense3"
        Me.txtLicense3.Size = New System.Drawing.Size(48, 20)
        Me.txtLicense3.TabIndex = 2
        Me.txtLicense3.Text = ""
        '
        'txtLicense4
        '
        Me.txtLicense4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicense4.Location = New System.Drawing.Point(160, 24)
        Me.txtLicense4.MaxLength = 5
        Me.txtLicense4.Name = "txtLicense4"
        Me.txtLicense4.Size = New System.Drawing.Size(48, 20)
        Me.txtLicense4.TabIndex = 3
        Me.txtLicense4.Text = ""
        '
        'txtLicense5
        '
        Me.txtLicense5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicense5.Location = New System.Drawing.Point(216, 24)
        Me.txtLicense5.MaxLength = 5
        Me.txtLicense5.Name = "txtLicense5"
        Me.txtLicense5.Size = New System.Drawing.Size(48, 20)
        Me.txtLicense5.TabIndex = 4
        Me.txtLicense5.Text = ""
        '
        'grpLicense
        '
        Me.grpLicense.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.Label2, Me.Label1, Me.txtLicense2, Me.txtLicense3, Me.txtLicense1, Me.txtLicense4, Me.txtLicense5, Me.lblControl1})
        Me.grpLicense.Location = New System.Drawing.Point(8, 8)
        Me.grpLicense.Name = "grpLicense"
        Me.grpLicense.Size = New System.Drawing.Size(272, 64)
        Me.grpLicense.TabIndex = 0
        Me.grpLicense.TabStop = False
        Me.grpLicense.Text = "Please enter license details"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(208, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(8, 16)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "-"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(96, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(8, 16)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "-"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(148, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(8, 16)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "-"
        '
        'lblControl1
        '
        Me.lblControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblControl1.Location = New System.Drawing.Point(40, 26)
        Me.lblControl1.Name = "lblControl1"
        Me.lblControl1.Size = New System.Drawing.Size(8, 16)
        Me.lblControl1.TabIndex = 26
        Me.lblControl1.Text = "-"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(216, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'frmWelleRioLicenceEntry
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(290, 112)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCancel, Me.grpLicense, Me.btnOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWelleRioLicenceEntry"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WelleRio License Key Details"
        Me.grpLicense.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
