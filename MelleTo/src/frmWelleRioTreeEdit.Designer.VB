<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWelleRioTreeEdit
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents txtParentName As System.Windows.Forms.TextBox
    Friend WithEvents btnParentFind As System.Windows.Forms.Button
    Friend WithEvents grpDetails As System.Windows.Forms.GroupBox
    Friend WithEvents rdoOrganisation As System.Windows.Forms.RadioButton
    Friend WithEvents lblParentSelection As System.Windows.Forms.Label
    Friend WithEvents grpParentSelection As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents rdoProgramme As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.grpDetails = New System.Windows.Forms.GroupBox
		Me.lblLabel1 = New System.Windows.Forms.Label
		Me.txtName = New System.Windows.Forms.TextBox
		Me.lblLabel2 = New System.Windows.Forms.Label
		Me.txtCode = New System.Windows.Forms.TextBox
		Me.grpParentSelection = New System.Windows.Forms.GroupBox
		Me.lblParentSelection = New System.Windows.Forms.Label
		Me.rdoProgramme = New System.Windows.Forms.RadioButton
		Me.rdoOrganisation = New System.Windows.Forms.RadioButton
		Me.txtParentName = New System.Windows.Forms.TextBox
		Me.btnParentFind = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.grpDetails.SuspendLayout()
		Me.grpParentSelection.SuspendLayout()
		Me.SuspendLayout()
		'
		'grpDetails
		'
		Me.grpDetails.Controls.Add(Me.lblLabel1)
		Me.grpDetails.Controls.Add(Me.txtName)
		Me.grpDetails.Controls.Add(Me.lblLabel2)
		Me.grpDetails.Controls.Add(Me.txtCode)
		Me.grpDetails.Location = New System.Drawing.Point(8, 0)
		Me.grpDetails.Name = "grpDetails"
		Me.grpDetails.Size = New System.Drawing.Size(376, 72)
		Me.grpDetails.TabIndex = 0
		Me.grpDetails.TabStop = False
		Me.grpDetails.Text = "Details"
		'
		'lblLabel1
		'
		Me.lblLabel1.Location = New System.Drawing.Point(8, 20)
		Me.lblLabel1.Name = "lblLabel1"
		Me.lblLabel1.Size = New System.Drawing.Size(104, 16)
		Me.lblLabel1.TabIndex = 0
		Me.lblLabel1.Text = "Name"
		'
		'txtName
		'
		Me.txtName.Location = New System.Drawing.Point(120, 18)
		Me.txtName.Name = "txtName"
		Me.txtName.Size = New System.Drawing.Size(248, 21)
		Me.txtName.TabIndex = 1
		'
		'lblLabel2
		'
		Me.lblLabel2.Location = New System.Drawing.Point(8, 44)
		Me.lblLabel2.Name = "lblLabel2"
		Me.lblLabel2.Size = New System.Drawing.Size(104, 16)
		Me.lblLabel2.TabIndex = 2
		Me.lblLabel2.Text = "Reference number"
		'
		'txtCode
		'
		Me.txtCode.Location = New System.Drawing.Point(120, 42)
		Me.txtCode.Name = "txtCode"
		Me.txtCode.Size = New System.Drawing.Size(248, 21)
		Me.txtCode.TabIndex = 3
		'
		'grpParentSelection
		'
		Me.grpParentSelection.Controls.Add(Me.lblParentSelection)
		Me.grpParentSelection.Controls.Add(Me.rdoProgramme)
		Me.grpParentSelection.Controls.Add(Me.rdoOrganisation)
		Me.grpParentSelection.Controls.Add(Me.txtParentName)
		Me.grpParentSelection.Controls.Add(Me.btnParentFind)
		Me.grpParentSelection.Location = New System.Drawing.Point(8, 80)
		Me.grpParentSelection.Name = "grpParentSelection"
		Me.grpParentSelection.Size = New System.Drawing.Size(376, 72)
		Me.grpParentSelection.TabIndex = 1
		Me.grpParentSelection.TabStop = False
		Me.grpParentSelection.Text = "Parent"
		'
		'lblParentSelection
		'
		Me.lblParentSelection.Location = New System.Drawing.Point(8, 20)
		Me.lblParentSelection.Name = "lblParentSelection"
		Me.lblParentSelection.Size = New System.Drawing.Size(360, 16)
		Me.lblParentSelection.TabIndex = 0
		'
		'rdoProgramme
		'
		Me.rdoProgramme.Location = New System.Drawing.Point(8, 18)
		Me.rdoProgramme.Name = "rdoProgramme"
		Me.rdoProgramme.Size = New System.Drawing.Size(104, 20)
		Me.rdoProgramme.TabIndex = 1
		Me.rdoProgramme.Text = "Programme"
		'
		'rdoOrganisation
		'
		Me.rdoOrganisation.Location = New System.Drawing.Point(120, 18)
		Me.rdoOrganisation.Name = "rdoOrganisation"
		Me.rdoOrganisation.Size = New System.Drawing.Size(160, 20)
		Me.rdoOrganisation.TabIndex = 2
		Me.rdoOrganisation.Text = "Organisation Level"
		'
		'txtParentName
		'
		Me.txtParentName.BackColor = System.Drawing.SystemColors.Control
		Me.txtParentName.Location = New System.Drawing.Point(8, 42)
		Me.txtParentName.Name = "txtParentName"
		Me.txtParentName.ReadOnly = True
		Me.txtParentName.Size = New System.Drawing.Size(336, 21)
		Me.txtParentName.TabIndex = 3
		'
		'btnParentFind
		'
		Me.btnParentFind.BackColor = System.Drawing.Color.CadetBlue
		Me.btnParentFind.ForeColor = System.Drawing.Color.White
		Me.btnParentFind.Location = New System.Drawing.Point(352, 42)
		Me.btnParentFind.Name = "btnParentFind"
		Me.btnParentFind.Size = New System.Drawing.Size(16, 21)
		Me.btnParentFind.TabIndex = 4
		Me.btnParentFind.Text = "?"
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(216, 160)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(80, 24)
		Me.btnOK.TabIndex = 2
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(304, 160)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(80, 24)
		Me.btnCancel.TabIndex = 3
		Me.btnCancel.Text = "Cancel"
		'
		'frmWelleRioTreeEdit
		'
		Me.AcceptButton = Me.btnOK
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(392, 192)
		Me.Controls.Add(Me.grpDetails)
		Me.Controls.Add(Me.grpParentSelection)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.btnCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmWelleRioTreeEdit"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Details"
		Me.grpDetails.ResumeLayout(False)
		Me.grpParentSelection.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
