Partial Public Class frmPersonnelSelect
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lvwPersonnelSelect As System.Windows.Forms.ListView
    Friend WithEvents btnPersonnelAdd As System.Windows.Forms.Button
    Friend WithEvents btnPersonnelEdit As System.Windows.Forms.Button
    Friend WithEvents lvcPersonnelSelect1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcPersonnelSelect2a As System.Windows.Forms.ColumnHeader

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lvwPersonnelSelect = New System.Windows.Forms.ListView()
        Me.lvcPersonnelSelect1 = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect2 = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect2a = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect3 = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect4 = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect5 = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect6 = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect7 = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect8 = New System.Windows.Forms.ColumnHeader()
        Me.lvcPersonnelSelect9 = New System.Windows.Forms.ColumnHeader()
        Me.btnPersonnelAdd = New System.Windows.Forms.Button()
        Me.btnPersonnelEdit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCancel.Location = New System.Drawing.Point(472, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnOK.Location = New System.Drawing.Point(392, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'lvwPersonnelSelect
        '
        Me.lvwPersonnelSelect.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcPersonnelSelect1, Me.lvcPersonnelSelect2, Me.lvcPersonnelSelect2a, Me.lvcPersonnelSelect3, Me.lvcPersonnelSelect4, Me.lvcPersonnelSelect5, Me.lvcPersonnelSelect6, Me.lvcPersonnelSelect7, Me.lvcPersonnelSelect8, Me.lvcPersonnelSelect9})
        Me.lvwPersonnelSelect.FullRowSelect = True
        Me.lvwPersonnelSelect.GridLines = True
        Me.lvwPersonnelSelect.HideSelection = False
        Me.lvwPersonnelSelect.Location = New System.Drawing.Point(16, 16)
        Me.lvwPersonnelSelect.MultiSelect = False
        Me.lvwPersonnelSelect.Name = "lvwPersonnelSelect"
        Me.lvwPersonnelSelect.Size = New System.Drawing.Size(530, 304)
        Me.lvwPersonnelSelect.TabIndex = 34
        Me.lvwPersonnelSelect.Tag = "1"
        Me.lvwPersonnelSelect.View = System.Windows.Forms.View.Details
        '
        'lvcPersonnelSelect1
        '
        Me.lvcPersonnelSelect1.Text = "Name"
        Me.lvcPersonnelSelect1.Width = 94
        '
        'lvcPersonnelSelect2
        '
        Me.lvcPersonnelSelect2.Text = "Department"
        Me.lvcPersonnelSelect2.Width = 100
        '
        'lvcPersonnelSelect2a
        '
        Me.lvcPersonnelSelect2a.Text = "Organisation"
        Me.lvcPersonnelSelect2a.Width = 100
        '
        'lvcPersonnelSelect3
        '
        Me.lvcPersonnelSelect3.Text = "Int/Ext"
        Me.lvcPersonnelSelect3.Width = 50
        '
        'lvcPersonnelSelect4
        '
        Me.lvcPersonnelSelect4.Text = "Office"
        Me.lvcPersonnelSelect4.Width = 90
        '
        'lvcPersonnelSelect5
        '
        Me.lvcPersonnelSelect5.Text = "Mobile"
        Me.lvcPersonnelSelect5.Width = 90
        '
        'lvcPersonnelSelect6
        '
        Me.lvcPersonnelSelect6.Text = "Email"
        Me.lvcPersonnelSelect6.Width = 0
        '
        'lvcPersonnelSelect7
        '
        Me.lvcPersonnelSelect7.Text = "Fax"
        Me.lvcPersonnelSelect7.Width = 0
        '
        'lvcPersonnelSelect8
        '
        Me.lvcPersonnelSelect8.Text = "Home"
        Me.lvcPersonnelSelect8.Width = 0
        '
        'lvcPersonnelSelect9
        '
        Me.lvcPersonnelSelect9.Text = "Address"
        Me.lvcPersonnelSelect9.Width = 0
        '
        'btnPersonnelAdd
        '
        Me.btnPersonnelAdd.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnPersonnelAdd.Location = New System.Drawing.Point(16, 328)
        Me.btnPersonnelAdd.Name = "btnPersonnelAdd"
        Me.btnPersonnelAdd.TabIndex = 35
        Me.btnPersonnelAdd.Text = "Add"
        '
        'btnPersonnelEdit
        '
        Me.btnPersonnelEdit.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnPersonnelEdit.Location = New System.Drawing.Point(96, 328)
        Me.btnPersonnelEdit.Name = "btnPersonnelEdit"
        Me.btnPersonnelEdit.TabIndex = 36
        Me.btnPersonnelEdit.Text = "Edit"
        '
        'frmPersonnelSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(560, 358)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnPersonnelEdit, Me.btnPersonnelAdd, Me.lvwPersonnelSelect, Me.btnCancel, Me.btnOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmPersonnelSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Personnel Select"
        Me.ResumeLayout(False)

    End Sub

End Class
