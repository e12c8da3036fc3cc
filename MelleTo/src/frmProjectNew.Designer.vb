<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProjectNew
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblCaptionRegularText As System.Windows.Forms.Label
    Friend WithEvents lblCaptionBoldText As System.Windows.Forms.Label
    Friend WithEvents grpNew1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlNew1 As System.Windows.Forms.Panel
    Friend WithEvents txtProjectCode As System.Windows.Forms.TextBox
    Friend WithEvents txtProjectName As System.Windows.Forms.TextBox
    Friend WithEvents lblItemRef As System.Windows.Forms.Label
    Friend WithEvents lblItemName As System.Windows.Forms.Label
    Friend WithEvents rdoProgramme As System.Windows.Forms.RadioButton
    Friend WithEvents rdoOrganisation As System.Windows.Forms.RadioButton
    Friend WithEvents btnParentFind As System.Windows.Forms.Button
    Friend WithEvents lblProjectParent As System.Windows.Forms.Label
    Friend WithEvents txtParentProjectID As System.Windows.Forms.TextBox
    Friend WithEvents txtProgId As System.Windows.Forms.TextBox
    Friend WithEvents txtParentName As System.Windows.Forms.TextBox
    Friend WithEvents txtOrgId As System.Windows.Forms.TextBox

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
        Me.rdoOrganisation = New System.Windows.Forms.RadioButton
        Me.rdoProgramme = New System.Windows.Forms.RadioButton
        Me.lblProjectParent = New System.Windows.Forms.Label
        Me.txtParentName = New System.Windows.Forms.TextBox
        Me.btnParentFind = New System.Windows.Forms.Button
        Me.lblItemName = New System.Windows.Forms.Label
        Me.lblItemRef = New System.Windows.Forms.Label
        Me.txtProjectCode = New System.Windows.Forms.TextBox
        Me.txtProjectName = New System.Windows.Forms.TextBox
        Me.txtOrgId = New System.Windows.Forms.TextBox
        Me.txtProgId = New System.Windows.Forms.TextBox
        Me.txtParentProjectID = New System.Windows.Forms.TextBox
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
        Me.pnlCaption.TabIndex = 5
        '
        'lblCaptionRegularText
        '
        Me.lblCaptionRegularText.Location = New System.Drawing.Point(16, 40)
        Me.lblCaptionRegularText.Name = "lblCaptionRegularText"
        Me.lblCaptionRegularText.Size = New System.Drawing.Size(344, 16)
        Me.lblCaptionRegularText.TabIndex = 5
        Me.lblCaptionRegularText.Text = "Enter the name, reference number and CCG for this organisation."
        '
        'lblCaptionBoldText
        '
        Me.lblCaptionBoldText.Location = New System.Drawing.Point(16, 16)
        Me.lblCaptionBoldText.Name = "lblCaptionBoldText"
        Me.lblCaptionBoldText.Size = New System.Drawing.Size(344, 16)
        Me.lblCaptionBoldText.TabIndex = 4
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
        Me.pnlNew1.Controls.Add(Me.rdoOrganisation)
        Me.pnlNew1.Controls.Add(Me.rdoProgramme)
        Me.pnlNew1.Controls.Add(Me.lblProjectParent)
        Me.pnlNew1.Controls.Add(Me.txtParentName)
        Me.pnlNew1.Controls.Add(Me.btnParentFind)
        Me.pnlNew1.Controls.Add(Me.lblItemName)
        Me.pnlNew1.Controls.Add(Me.lblItemRef)
        Me.pnlNew1.Controls.Add(Me.txtProjectCode)
        Me.pnlNew1.Controls.Add(Me.txtProjectName)
        Me.pnlNew1.Controls.Add(Me.txtOrgId)
        Me.pnlNew1.Controls.Add(Me.txtProgId)
        Me.pnlNew1.Controls.Add(Me.txtParentProjectID)
        Me.pnlNew1.Location = New System.Drawing.Point(16, 72)
        Me.pnlNew1.Name = "pnlNew1"
        Me.pnlNew1.Size = New System.Drawing.Size(360, 88)
        Me.pnlNew1.TabIndex = 10
        '
        'rdoOrganisation
        '
        Me.rdoOrganisation.Location = New System.Drawing.Point(216, 40)
        Me.rdoOrganisation.Name = "rdoOrganisation"
        Me.rdoOrganisation.Size = New System.Drawing.Size(128, 16)
        Me.rdoOrganisation.TabIndex = 19
        Me.rdoOrganisation.Text = "Organisation Level"
        '
        'rdoProgramme
        '
        Me.rdoProgramme.Location = New System.Drawing.Point(128, 40)
        Me.rdoProgramme.Name = "rdoProgramme"
        Me.rdoProgramme.Size = New System.Drawing.Size(72, 16)
        Me.rdoProgramme.TabIndex = 18
        Me.rdoProgramme.Text = "Programme"
        '
        'lblProjectParent
        '
        Me.lblProjectParent.AccessibleName = ""
        Me.lblProjectParent.Location = New System.Drawing.Point(8, 64)
        Me.lblProjectParent.Name = "lblProjectParent"
        Me.lblProjectParent.Size = New System.Drawing.Size(112, 16)
        Me.lblProjectParent.TabIndex = 15
        Me.lblProjectParent.Text = "Project Parent"
        '
        'txtParentName
        '
        Me.txtParentName.BackColor = System.Drawing.SystemColors.Control
        Me.txtParentName.Location = New System.Drawing.Point(128, 64)
        Me.txtParentName.Name = "txtParentName"
        Me.txtParentName.ReadOnly = True
        Me.txtParentName.Size = New System.Drawing.Size(200, 21)
        Me.txtParentName.TabIndex = 14
        Me.txtParentName.Text = ""
        '
        'btnParentFind
        '
        Me.btnParentFind.BackColor = System.Drawing.Color.CadetBlue
        Me.btnParentFind.ForeColor = System.Drawing.Color.White
        Me.btnParentFind.Location = New System.Drawing.Point(344, 64)
        Me.btnParentFind.Name = "btnParentFind"
        Me.btnParentFind.Size = New System.Drawing.Size(16, 21)
        Me.btnParentFind.TabIndex = 13
        Me.btnParentFind.Text = "?"
        '
        'lblItemName
        '
        Me.lblItemName.AccessibleName = ""
        Me.lblItemName.Location = New System.Drawing.Point(8, 0)
        Me.lblItemName.Name = "lblItemName"
        Me.lblItemName.Size = New System.Drawing.Size(112, 16)
        Me.lblItemName.TabIndex = 11
        Me.lblItemName.Text = "Name"
        '
        'lblItemRef
        '
        Me.lblItemRef.AccessibleName = ""
        Me.lblItemRef.Location = New System.Drawing.Point(8, 20)
        Me.lblItemRef.Name = "lblItemRef"
        Me.lblItemRef.Size = New System.Drawing.Size(112, 16)
        Me.lblItemRef.TabIndex = 10
        Me.lblItemRef.Text = "Reference number"
        '
        'txtProjectCode
        '
        Me.txtProjectCode.Location = New System.Drawing.Point(128, 20)
        Me.txtProjectCode.Name = "txtProjectCode"
        Me.txtProjectCode.Size = New System.Drawing.Size(216, 21)
        Me.txtProjectCode.TabIndex = 9
        Me.txtProjectCode.Text = ""
        '
        'txtProjectName
        '
        Me.txtProjectName.Location = New System.Drawing.Point(128, 0)
        Me.txtProjectName.Name = "txtProjectName"
        Me.txtProjectName.Size = New System.Drawing.Size(216, 21)
        Me.txtProjectName.TabIndex = 8
        Me.txtProjectName.Text = ""
        '
        'txtOrgId
        '
        Me.txtOrgId.Location = New System.Drawing.Point(160, 160)
        Me.txtOrgId.Name = "txtOrgId"
        Me.txtOrgId.ReadOnly = True
        Me.txtOrgId.Size = New System.Drawing.Size(16, 21)
        Me.txtOrgId.TabIndex = 17
        Me.txtOrgId.Text = ""
        '
        'txtProgId
        '
        Me.txtProgId.Location = New System.Drawing.Point(128, 160)
        Me.txtProgId.Name = "txtProgId"
        Me.txtProgId.ReadOnly = True
        Me.txtProgId.Size = New System.Drawing.Size(16, 21)
        Me.txtProgId.TabIndex = 16
        Me.txtProgId.Text = ""
        '
        'txtParentProjectID
        '
        Me.txtParentProjectID.Location = New System.Drawing.Point(104, 160)
        Me.txtParentProjectID.Name = "txtParentProjectID"
        Me.txtParentProjectID.ReadOnly = True
        Me.txtParentProjectID.Size = New System.Drawing.Size(16, 21)
        Me.txtParentProjectID.TabIndex = 15
        Me.txtParentProjectID.Text = ""
        '
        'frmProjectNew
        '
        Me.AcceptButton = Me.btnNext
        Me.ClientSize = New System.Drawing.Size(376, 200)
        Me.Controls.Add(Me.grpNew1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmProjectNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create a NewProject"
        Me.grpNew1.ResumeLayout(False)
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlNew1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
