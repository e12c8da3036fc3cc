<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVelvidexUserOutlookImport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents lvwContactsSelect As System.Windows.Forms.ListView
    Friend WithEvents lvcSelect1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcSelect0 As System.Windows.Forms.ColumnHeader
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnImportSelected = New System.Windows.Forms.Button
        Me.lvwContactsSelect = New System.Windows.Forms.ListView
        Me.lvcSelect0 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect1 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect2 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect3 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect4 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect5 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect6 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect3a = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect8 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect9 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect10 = New System.Windows.Forms.ColumnHeader
        Me.lvcSelect11 = New System.Windows.Forms.ColumnHeader
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.SuspendLayout()
        '
        'btnImportSelected
        '
        Me.btnImportSelected.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnImportSelected.Location = New System.Drawing.Point(144, 400)
        Me.btnImportSelected.Name = "btnImportSelected"
        Me.btnImportSelected.Size = New System.Drawing.Size(112, 23)
        Me.btnImportSelected.TabIndex = 40
        Me.btnImportSelected.Text = "Import Selected"
        '
        'lvwContactsSelect
        '
        Me.lvwContactsSelect.CheckBoxes = True
        Me.lvwContactsSelect.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcSelect0, Me.lvcSelect1, Me.lvcSelect2, Me.lvcSelect3, Me.lvcSelect3a, Me.lvcSelect4, Me.lvcSelect5, Me.lvcSelect6, Me.lvcSelect8, Me.lvcSelect9, Me.lvcSelect10, Me.lvcSelect11})
        Me.lvwContactsSelect.FullRowSelect = True
        Me.lvwContactsSelect.GridLines = True
        Me.lvwContactsSelect.HideSelection = False
        Me.lvwContactsSelect.Location = New System.Drawing.Point(144, 16)
        Me.lvwContactsSelect.MultiSelect = False
        Me.lvwContactsSelect.Name = "lvwContactsSelect"
        Me.lvwContactsSelect.Size = New System.Drawing.Size(552, 376)
        Me.lvwContactsSelect.TabIndex = 39
        Me.lvwContactsSelect.Tag = "1"
        Me.lvwContactsSelect.View = System.Windows.Forms.View.Details
        '
        'lvcSelect0
        '
        Me.lvcSelect0.Text = ""
        Me.lvcSelect0.Width = 20
        '
        'lvcSelect1
        '
        Me.lvcSelect1.Text = "Surname"
        Me.lvcSelect1.Width = 94
        '
        'lvcSelect2
        '
        Me.lvcSelect2.Text = "Forenames"
        Me.lvcSelect2.Width = 100
        '
        'lvcSelect3
        '
        Me.lvcSelect3.Text = "Title"
        Me.lvcSelect3.Width = 50
        '
        'lvcSelect4
        '
        Me.lvcSelect4.Text = "Company"
        Me.lvcSelect4.Width = 130
        '
        'lvcSelect5
        '
        Me.lvcSelect5.Text = "Department"
        Me.lvcSelect5.Width = 100
        '
        'lvcSelect6
        '
        Me.lvcSelect6.Text = "Job Title"
        Me.lvcSelect6.Width = 100
        '
        'lvcSelect3a
        '
        Me.lvcSelect3a.Text = "Email"
        Me.lvcSelect3a.Width = 150
        '
        'lvcSelect8
        '
        Me.lvcSelect8.Text = "Office"
        Me.lvcSelect8.Width = 100
        '
        'lvcSelect9
        '
        Me.lvcSelect9.Text = "Fax"
        Me.lvcSelect9.Width = 100
        '
        'lvcSelect10
        '
        Me.lvcSelect10.Text = "Mobile"
        Me.lvcSelect10.Width = 100
        '
        'lvcSelect11
        '
        Me.lvcSelect11.Text = "Address"
        Me.lvcSelect11.Width = 200
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(624, 400)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 38
        Me.btnCancel.Text = "Close"
        '
        'TreeView1
        '
        Me.TreeView1.ImageIndex = -1
        Me.TreeView1.Location = New System.Drawing.Point(16, 16)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = -1
        Me.TreeView1.Size = New System.Drawing.Size(121, 376)
        Me.TreeView1.TabIndex = 42
        '
        'frmVelvidexUserOutlookImport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(706, 432)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TreeView1, Me.btnImportSelected, Me.lvwContactsSelect, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmVelvidexUserOutlookImport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Outlook Import"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnImportSelected As System.Windows.Forms.Button
    Friend WithEvents lvcSelect3a As System.Windows.Forms.ColumnHeader
End Class
