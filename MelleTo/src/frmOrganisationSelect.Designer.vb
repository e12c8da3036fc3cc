Partial Class frmOrganisationSelect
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
    Friend WithEvents grpOrganisation As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tvwOrganisation As System.Windows.Forms.TreeView
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpOrganisation = New System.Windows.Forms.GroupBox
        Me.tvwOrganisation = New System.Windows.Forms.TreeView
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.grpOrganisation.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpOrganisation
        '
        Me.grpOrganisation.Controls.AddRange(New System.Windows.Forms.Control() {Me.tvwOrganisation})
        Me.grpOrganisation.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpOrganisation.Location = New System.Drawing.Point(8, 8)
        Me.grpOrganisation.Name = "grpOrganisation"
        Me.grpOrganisation.Size = New System.Drawing.Size(352, 312)
        Me.grpOrganisation.TabIndex = 4
        Me.grpOrganisation.TabStop = False
        Me.grpOrganisation.Text = "Organisation Levels"
        '
        'tvwOrganisation
        '
        Me.tvwOrganisation.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tvwOrganisation.HideSelection = False
        Me.tvwOrganisation.ImageIndex = -1
        Me.tvwOrganisation.ItemHeight = 18
        Me.tvwOrganisation.Location = New System.Drawing.Point(16, 24)
        Me.tvwOrganisation.Name = "tvwOrganisation"
        Me.tvwOrganisation.SelectedImageIndex = -1
        Me.tvwOrganisation.Size = New System.Drawing.Size(320, 272)
        Me.tvwOrganisation.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(280, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(200, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        '
        'frmOrganisationSelect
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(370, 360)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCancel, Me.btnOK, Me.grpOrganisation})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(376, 392)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(376, 392)
        Me.Name = "frmOrganisationSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Organisation Level Selection"
        Me.grpOrganisation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
