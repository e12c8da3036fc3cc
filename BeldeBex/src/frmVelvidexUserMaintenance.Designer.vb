<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVelvidexUserMaintenance
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnUserEdit As System.Windows.Forms.Button
    Friend WithEvents lvwUserSelect As System.Windows.Forms.ListView
    Friend WithEvents btnUserOK As System.Windows.Forms.Button
    Friend WithEvents lvcUserSelect1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcUserSelect2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcUserSelect3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcUserSelect4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcUserSelect5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnUserNew As System.Windows.Forms.Button
    Friend WithEvents mnuMainFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainForm As System.Windows.Forms.MainMenu
    Friend WithEvents btnDisableEnable As System.Windows.Forms.Button
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmVelvidexUserMaintenance))
        Me.btnUserEdit = New System.Windows.Forms.Button
        Me.btnUserNew = New System.Windows.Forms.Button
        Me.lvwUserSelect = New System.Windows.Forms.ListView
        Me.lvcUserSelect1 = New System.Windows.Forms.ColumnHeader
        Me.lvcUserSelect2 = New System.Windows.Forms.ColumnHeader
        Me.lvcUserSelect3 = New System.Windows.Forms.ColumnHeader
        Me.lvcUserSelect4 = New System.Windows.Forms.ColumnHeader
        Me.lvcUserSelect5 = New System.Windows.Forms.ColumnHeader
        Me.lvcUserSelect6 = New System.Windows.Forms.ColumnHeader
        Me.btnUserOK = New System.Windows.Forms.Button
        Me.mnuMainForm = New System.Windows.Forms.MainMenu
        Me.mnuMainFile = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuOpen = New System.Windows.Forms.MenuItem
        Me.mnuSeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuImport = New System.Windows.Forms.MenuItem
        Me.mnuSeparator2 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.btnDisableEnable = New System.Windows.Forms.Button
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.SuspendLayout()
        '
        'btnUserEdit
        '
        Me.btnUserEdit.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnUserEdit.Location = New System.Drawing.Point(96, 328)
        Me.btnUserEdit.Name = "btnUserEdit"
        Me.btnUserEdit.TabIndex = 2
        Me.btnUserEdit.Text = "Open"
        '
        'btnUserNew
        '
        Me.btnUserNew.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnUserNew.Location = New System.Drawing.Point(16, 328)
        Me.btnUserNew.Name = "btnUserNew"
        Me.btnUserNew.TabIndex = 1
        Me.btnUserNew.Text = "New"
        '
        'lvwUserSelect
        '
        Me.lvwUserSelect.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcUserSelect1, Me.lvcUserSelect2, Me.lvcUserSelect3, Me.lvcUserSelect4, Me.lvcUserSelect5, Me.lvcUserSelect6})
        Me.lvwUserSelect.FullRowSelect = True
        Me.lvwUserSelect.GridLines = True
        Me.lvwUserSelect.HideSelection = False
        Me.lvwUserSelect.Location = New System.Drawing.Point(16, 24)
        Me.lvwUserSelect.MultiSelect = False
        Me.lvwUserSelect.Name = "lvwUserSelect"
        Me.lvwUserSelect.Size = New System.Drawing.Size(590, 290)
        Me.lvwUserSelect.TabIndex = 0
        Me.lvwUserSelect.Tag = "1"
        Me.lvwUserSelect.View = System.Windows.Forms.View.Details
        '
        'lvcUserSelect1
        '
        Me.lvcUserSelect1.Text = "Username"
        Me.lvcUserSelect1.Width = 120
        '
        'lvcUserSelect2
        '
        Me.lvcUserSelect2.Text = "Surname"
        Me.lvcUserSelect2.Width = 100
        '
        'lvcUserSelect3
        '
        Me.lvcUserSelect3.Text = "Forenames"
        Me.lvcUserSelect3.Width = 100
        '
        'lvcUserSelect4
        '
        Me.lvcUserSelect4.Text = "Access Type"
        Me.lvcUserSelect4.Width = 95
        '
        'lvcUserSelect5
        '
        Me.lvcUserSelect5.Text = "Access Levels"
        Me.lvcUserSelect5.Width = 90
        '
        'lvcUserSelect6
        '
        Me.lvcUserSelect6.Text = "Disabled"
        '
        'btnUserOK
        '
        Me.btnUserOK.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnUserOK.Location = New System.Drawing.Point(534, 328)
        Me.btnUserOK.Name = "btnUserOK"
        Me.btnUserOK.TabIndex = 4
        Me.btnUserOK.Text = "Close"
        '
        'mnuMainForm
        '
        Me.mnuMainForm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainFile})
        '
        'mnuMainFile
        '
        Me.mnuMainFile.Index = 0
        Me.mnuMainFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuOpen, Me.mnuSeparator1, Me.mnuImport, Me.mnuSeparator2, Me.mnuExit})
        Me.mnuMainFile.Text = "&File"
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Text = "&New"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 1
        Me.mnuOpen.Text = "&Open"
        '
        'mnuSeparator1
        '
        Me.mnuSeparator1.Index = 2
        Me.mnuSeparator1.Text = "-"
        '
        'mnuImport
        '
        Me.mnuImport.Index = 3
        Me.mnuImport.Text = "&Import from Outlook"
        '
        'mnuSeparator2
        '
        Me.mnuSeparator2.Index = 4
        Me.mnuSeparator2.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 5
        Me.mnuExit.Text = "&Exit"
        '
        'btnDisableEnable
        '
        Me.btnDisableEnable.Enabled = False
        Me.btnDisableEnable.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnDisableEnable.Location = New System.Drawing.Point(176, 328)
        Me.btnDisableEnable.Name = "btnDisableEnable"
        Me.btnDisableEnable.TabIndex = 3
        Me.btnDisableEnable.Text = "Disable"
        Me.btnDisableEnable.Visible = False
        '
        'ToolBar1
        '
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(18, 18)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(618, 21)
        Me.ToolBar1.TabIndex = 5
        '
        'frmVelvidexUserMaintenance
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 359)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ToolBar1, Me.btnDisableEnable, Me.btnUserEdit, Me.btnUserNew, Me.lvwUserSelect, Me.btnUserOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMainForm
        Me.Name = "frmVelvidexUserMaintenance"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WelleRio User Maintenance"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvcUserSelect6 As System.Windows.Forms.ColumnHeader
End Class
