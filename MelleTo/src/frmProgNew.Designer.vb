Partial Class frmProgNew
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents txtParentID As System.Windows.Forms.TextBox
    Friend WithEvents grpNew1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlNew1 As System.Windows.Forms.Panel
    Friend WithEvents lblControlParent As System.Windows.Forms.Label
    Friend WithEvents btnOrganisationFind As System.Windows.Forms.Button
    Friend WithEvents lblForm10 As System.Windows.Forms.Label
    Friend WithEvents txtProgCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCaptionRegularText As System.Windows.Forms.Label
    Friend WithEvents lblCaptionBoldText As System.Windows.Forms.Label
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblForm1 As System.Windows.Forms.Label
    Friend WithEvents txtParentName As System.Windows.Forms.TextBox
    Friend WithEvents txtProgName As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpNew1 = New System.Windows.Forms.GroupBox
        Me.pnlCaption = New System.Windows.Forms.Panel
        Me.lblCaptionRegularText = New System.Windows.Forms.Label
        Me.lblCaptionBoldText = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.pnlNew1 = New System.Windows.Forms.Panel
        Me.lblForm1 = New System.Windows.Forms.Label
        Me.txtProgName = New System.Windows.Forms.TextBox
        Me.lblForm10 = New System.Windows.Forms.Label
        Me.txtProgCode = New System.Windows.Forms.TextBox
        Me.lblControlParent = New System.Windows.Forms.Label
        Me.txtParentName = New System.Windows.Forms.TextBox
        Me.btnOrganisationFind = New System.Windows.Forms.Button
        Me.txtParentID = New System.Windows.Forms.TextBox
        Me.grpNew1.SuspendLayout()
        Me.pnlCaption.SuspendLayout()
        Me.pnlNew1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpNew1
        '
        Me.grpNew1.Controls.Add(Me.pnlCaption)
        Me.grpNew1.Controls.Add(Me.btnCancel)
        Me.grpNew1.Controls.Add(Me.btnNext)
        Me.grpNew1.Controls.Add(Me.pnlNew1)
        Me.grpNew1.Location = New System.Drawing.Point(0, 0)
        Me.grpNew1.Name = "grpNew1"
        Me.grpNew1.Size = New System.Drawing.Size(376, 200)
        Me.grpNew1.TabIndex = 0
        Me.grpNew1.TabStop = False
        '
        'pnlCaption
        '
        Me.pnlCaption.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlCaption.Controls.Add(Me.lblCaptionRegularText)
        Me.pnlCaption.Controls.Add(Me.lblCaptionBoldText)
        Me.pnlCaption.Location = New System.Drawing.Point(0, 0)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Size = New System.Drawing.Size(376, 64)
        Me.pnlCaption.TabIndex = 8
        '
        'lblCaptionRegularText
        '
        Me.lblCaptionRegularText.Location = New System.Drawing.Point(16, 40)
        Me.lblCaptionRegularText.Name = "lblCaptionRegularText"
        Me.lblCaptionRegularText.Size = New System.Drawing.Size(344, 16)
        Me.lblCaptionRegularText.TabIndex = 1
        '
        'lblCaptionBoldText
        '
        Me.lblCaptionBoldText.Location = New System.Drawing.Point(16, 16)
        Me.lblCaptionBoldText.Name = "lblCaptionBoldText"
        Me.lblCaptionBoldText.Size = New System.Drawing.Size(344, 16)
        Me.lblCaptionBoldText.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(288, 168)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(78, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'btnNext
        '
        Me.btnNext.Enabled = False
        Me.btnNext.Location = New System.Drawing.Point(200, 168)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 24)
        Me.btnNext.TabIndex = 6
        Me.btnNext.Text = "Next >>"
        '
        'pnlNew1
        '
        Me.pnlNew1.Controls.Add(Me.lblForm1)
        Me.pnlNew1.Controls.Add(Me.txtProgName)
        Me.pnlNew1.Controls.Add(Me.lblForm10)
        Me.pnlNew1.Controls.Add(Me.txtProgCode)
        Me.pnlNew1.Controls.Add(Me.lblControlParent)
        Me.pnlNew1.Controls.Add(Me.txtParentName)
        Me.pnlNew1.Controls.Add(Me.btnOrganisationFind)
        Me.pnlNew1.Controls.Add(Me.txtParentID)
        Me.pnlNew1.Location = New System.Drawing.Point(16, 72)
        Me.pnlNew1.Name = "pnlNew1"
        Me.pnlNew1.Size = New System.Drawing.Size(360, 88)
        Me.pnlNew1.TabIndex = 1
        '
        'lblForm1
        '
        Me.lblForm1.Location = New System.Drawing.Point(8, 0)
        Me.lblForm1.Name = "lblForm1"
        Me.lblForm1.Size = New System.Drawing.Size(112, 16)
        Me.lblForm1.TabIndex = 0
        Me.lblForm1.Text = "Name"
        '
        'txtProgName
        '
        Me.txtProgName.Location = New System.Drawing.Point(128, 0)
        Me.txtProgName.Name = "txtProgName"
        Me.txtProgName.Size = New System.Drawing.Size(216, 21)
        Me.txtProgName.TabIndex = 1
        Me.txtProgName.Text = ""
        '
        'lblForm10
        '
        Me.lblForm10.Location = New System.Drawing.Point(8, 24)
        Me.lblForm10.Name = "lblForm10"
        Me.lblForm10.Size = New System.Drawing.Size(112, 16)
        Me.lblForm10.TabIndex = 2
        Me.lblForm10.Text = "Reference number"
        '
        'txtProgCode
        '
        Me.txtProgCode.Location = New System.Drawing.Point(128, 24)
        Me.txtProgCode.Name = "txtProgCode"
        Me.txtProgCode.Size = New System.Drawing.Size(216, 21)
        Me.txtProgCode.TabIndex = 3
        Me.txtProgCode.Text = ""
        '
        'lblControlParent
        '
        Me.lblControlParent.Location = New System.Drawing.Point(8, 56)
        Me.lblControlParent.Name = "lblControlParent"
        Me.lblControlParent.Size = New System.Drawing.Size(112, 16)
        Me.lblControlParent.TabIndex = 4
        Me.lblControlParent.Text = "Organisation Level"
        '
        'txtParentName
        '
        Me.txtParentName.BackColor = System.Drawing.SystemColors.Control
        Me.txtParentName.Location = New System.Drawing.Point(128, 56)
        Me.txtParentName.Name = "txtParentName"
        Me.txtParentName.ReadOnly = True
        Me.txtParentName.Size = New System.Drawing.Size(200, 21)
        Me.txtParentName.TabIndex = 5
        Me.txtParentName.Text = ""
        '
        'btnOrganisationFind
        '
        Me.btnOrganisationFind.BackColor = System.Drawing.Color.CadetBlue
        Me.btnOrganisationFind.ForeColor = System.Drawing.Color.White
        Me.btnOrganisationFind.Location = New System.Drawing.Point(336, 56)
        Me.btnOrganisationFind.Name = "btnOrganisationFind"
        Me.btnOrganisationFind.Size = New System.Drawing.Size(16, 21)
        Me.btnOrganisationFind.TabIndex = 6
        Me.btnOrganisationFind.Text = "?"
        '
        'txtParentID
        '
        Me.txtParentID.Location = New System.Drawing.Point(104, 160)
        Me.txtParentID.Name = "txtParentID"
        Me.txtParentID.ReadOnly = True
        Me.txtParentID.Size = New System.Drawing.Size(16, 21)
        Me.txtParentID.TabIndex = 7
        Me.txtParentID.TabStop = False
        Me.txtParentID.Text = ""
        '
        'frmProgNew
        '
        Me.AcceptButton = Me.btnNext
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(376, 200)
        Me.Controls.Add(Me.grpNew1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Create a New Programme"
        Me.grpNew1.ResumeLayout(False)
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlNew1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
