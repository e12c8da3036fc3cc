Partial Class frmOrganisationEdit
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents txtDescriptive As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpOrganisation As System.Windows.Forms.GroupBox
    Friend WithEvents lblControl0 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpOrganisation = New System.Windows.Forms.GroupBox
        Me.txtDescriptive = New System.Windows.Forms.TextBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblControl0 = New System.Windows.Forms.Label
        Me.grpOrganisation.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpOrganisation
        '
        Me.grpOrganisation.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtDescriptive})
        Me.grpOrganisation.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpOrganisation.Location = New System.Drawing.Point(8, 8)
        Me.grpOrganisation.Name = "grpOrganisation"
        Me.grpOrganisation.Size = New System.Drawing.Size(320, 64)
        Me.grpOrganisation.TabIndex = 3
        Me.grpOrganisation.TabStop = False
        Me.grpOrganisation.Text = "Organisation Level Name"
        '
        'txtDescriptive
        '
        Me.txtDescriptive.Location = New System.Drawing.Point(24, 24)
        Me.txtDescriptive.Name = "txtDescriptive"
        Me.txtDescriptive.Size = New System.Drawing.Size(272, 20)
        Me.txtDescriptive.TabIndex = 0
        Me.txtDescriptive.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(248, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(168, 80)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'lblControl0
        '
        Me.lblControl0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl0.Location = New System.Drawing.Point(40, 256)
        Me.lblControl0.Name = "lblControl0"
        Me.lblControl0.Size = New System.Drawing.Size(64, 23)
        Me.lblControl0.TabIndex = 21
        '
        'frmOrganisationEdit
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(336, 112)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblControl0, Me.grpOrganisation, Me.btnCancel, Me.btnOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(342, 144)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(342, 144)
        Me.Name = "frmOrganisationEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Organisation Level"
        Me.grpOrganisation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
