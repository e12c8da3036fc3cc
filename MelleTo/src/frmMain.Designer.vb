#Region " Imports "

Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.Data.SqlClient
Imports BIAuditTrail
Imports BusinessIntelligence
Imports CalreTia.BTSysUserData
Imports CalreTia.BTAuditTrailData
Imports CalreTia.BTMeetingMinutesData

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuMainFile = New System.Windows.Forms.MenuItem
        Me.mnuMainNew = New System.Windows.Forms.MenuItem
        Me.mnuMainNewMinutes = New System.Windows.Forms.MenuItem
        Me.mnuMainNewProg = New System.Windows.Forms.MenuItem
        Me.mnuMainNewSubProg = New System.Windows.Forms.MenuItem
        Me.mnuMainNewProject = New System.Windows.Forms.MenuItem
        Me.mnuMainNewSubProject = New System.Windows.Forms.MenuItem
        Me.mnuMainNewInitiative = New System.Windows.Forms.MenuItem
        Me.mnuMainNewOrganisation = New System.Windows.Forms.MenuItem
        Me.mnuMainOpen = New System.Windows.Forms.MenuItem
        Me.mnuMainOpenMinutes = New System.Windows.Forms.MenuItem
        Me.mnuMainSpr1 = New System.Windows.Forms.MenuItem
        Me.mnuMainSave = New System.Windows.Forms.MenuItem
        Me.mnuMainSpr2 = New System.Windows.Forms.MenuItem
        Me.mnuMainPrint = New System.Windows.Forms.MenuItem
        Me.mnuMainSpr3 = New System.Windows.Forms.MenuItem
        Me.mnuMainExit = New System.Windows.Forms.MenuItem
        Me.mnuMainEdit = New System.Windows.Forms.MenuItem
        Me.mnuMainCopy = New System.Windows.Forms.MenuItem
        Me.mnuMainCut = New System.Windows.Forms.MenuItem
        Me.mnuMainPaste = New System.Windows.Forms.MenuItem
        Me.mnuMainTools = New System.Windows.Forms.MenuItem
        Me.mnuMainMaint = New System.Windows.Forms.MenuItem
        Me.mnuMainUserMaint = New System.Windows.Forms.MenuItem
        Me.mnuMainPersonnel = New System.Windows.Forms.MenuItem
        Me.mnuMainAudit = New System.Windows.Forms.MenuItem
        Me.mnuMainReporting = New System.Windows.Forms.MenuItem
        Me.mnuMainReportsMeetingTasks = New System.Windows.Forms.MenuItem
        Me.mnuMainReportsMeetingList1 = New System.Windows.Forms.MenuItem
        Me.mnuMainReportsMeetingList2 = New System.Windows.Forms.MenuItem
        Me.mnuMainTasks = New System.Windows.Forms.MenuItem
        Me.mnuMainTasksPersonnel = New System.Windows.Forms.MenuItem
        Me.mnuPrintTasks = New System.Windows.Forms.MenuItem
        Me.mnuMainTasksManager = New System.Windows.Forms.MenuItem
        Me.mnuMainTasksAll = New System.Windows.Forms.MenuItem
        Me.mnuMainHelp = New System.Windows.Forms.MenuItem
        Me.mnuMainAbout = New System.Windows.Forms.MenuItem
        Me.cmuToolbarNew = New System.Windows.Forms.ContextMenu
        Me.mnuToolbarNewProg = New System.Windows.Forms.MenuItem
        Me.mnuToolbarNewSubProg = New System.Windows.Forms.MenuItem
        Me.mnuToolbarNewProject = New System.Windows.Forms.MenuItem
        Me.mnuToolbarNewSubProject = New System.Windows.Forms.MenuItem
        Me.mnuToolbarNewInitiative = New System.Windows.Forms.MenuItem
        Me.mnuToolbarNewOrganisation = New System.Windows.Forms.MenuItem
        Me.cmuToolbarOpen = New System.Windows.Forms.ContextMenu
        Me.mnuToolbarOpenProg = New System.Windows.Forms.MenuItem
        Me.mnuToolbarOpenSubProg = New System.Windows.Forms.MenuItem
        Me.mnuToolbarOpenProject = New System.Windows.Forms.MenuItem
        Me.mnuToolbarOpenSubProject = New System.Windows.Forms.MenuItem
        Me.mnuToolbarOpenInitiative = New System.Windows.Forms.MenuItem
        Me.mnuToolbarOpenOrganisation = New System.Windows.Forms.MenuItem
        Me.imgListToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.sbrMain = New System.Windows.Forms.StatusBar()
        Me.sbrMainPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.sbrMainPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.sbrMainPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.splMainLeft = New System.Windows.Forms.Splitter()
        Me.ntiNotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmuNotifyIcon = New System.Windows.Forms.ContextMenu
        Me.mnuNotifyShow = New System.Windows.Forms.MenuItem
        Me.tbrSpace4 = New System.Windows.Forms.ToolBarButton
        Me.cmuTreeviewMain = New System.Windows.Forms.ContextMenu
        Me.mnuTreeviewNew = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewNewMeeting = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewSeparator3 = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewNewProg = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewNewSubProgramme = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewNewProject = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewNewSubProject = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewNewInitiative = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewNewOrganisation = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewOpenNode = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewSeparator0 = New System.Windows.Forms.MenuItem
        Me.mnuTreeViewObjectives = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewSeparator1a = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewMinutes = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewSeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewOpenProg = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewOpenSubProg = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewOpenProject = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewOpenSubProject = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewOpenInitiative = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewSeparator2 = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewRename = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewDelete = New System.Windows.Forms.MenuItem
        Me.mnuTreeviewMove = New System.Windows.Forms.MenuItem
        Me.imgListTreeviews = New System.Windows.Forms.ImageList(Me.components)
        Me.imgListLarge = New System.Windows.Forms.ImageList(Me.components)
        Me.ttpPortfolioProgramme = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnGenerateMinutesDocument = New System.Windows.Forms.Button
        Me.btnDistributeMinutes = New System.Windows.Forms.Button
        Me.erpErrorProvider = New System.Windows.Forms.ErrorProvider
        Me.tbrMain = New System.Windows.Forms.ToolBar
        Me.tbrSpace = New System.Windows.Forms.ToolBarButton
        Me.tbrMainNew = New System.Windows.Forms.ToolBarButton
        Me.tbrSpace2 = New System.Windows.Forms.ToolBarButton
        Me.tbrMainOpen = New System.Windows.Forms.ToolBarButton
        Me.tbrSpace5 = New System.Windows.Forms.ToolBarButton
        Me.tbrMainSave = New System.Windows.Forms.ToolBarButton
        Me.tbrMainPrint = New System.Windows.Forms.ToolBarButton
        Me.tbrMainPreview = New System.Windows.Forms.ToolBarButton
        Me.tbrSpace3 = New System.Windows.Forms.ToolBarButton
        Me.tbrMainCut = New System.Windows.Forms.ToolBarButton
        Me.tbrMainCopy = New System.Windows.Forms.ToolBarButton
        Me.tbrMainPaste = New System.Windows.Forms.ToolBarButton
        Me.tbrSpace6 = New System.Windows.Forms.ToolBarButton
        Me.tbrListviewDetails = New System.Windows.Forms.ToolBarButton
        Me.tbrGraphicDisplay = New System.Windows.Forms.ToolBarButton
        Me.tbrSpace7 = New System.Windows.Forms.ToolBarButton
        Me.tbrMSProject = New System.Windows.Forms.ToolBarButton
        Me.tbrMainTasks = New System.Windows.Forms.ToolBarButton
        Me.tbrSpace8 = New System.Windows.Forms.ToolBarButton
        Me.pnlMainCentre = New System.Windows.Forms.Panel()
        Me.grpTreeviewLogo = New System.Windows.Forms.GroupBox()
        Me.lblTreeviewHeader = New System.Windows.Forms.Label()
        Me.lblTreeviewHeader2 = New System.Windows.Forms.Label()
        Me.grpTreeview = New System.Windows.Forms.GroupBox()
        Me.tvwMainLeft = New System.Windows.Forms.TreeView()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblVelvidex = New System.Windows.Forms.Label()
        Me.splMainRight = New System.Windows.Forms.Splitter()
        Me.pnlWelleRio = New System.Windows.Forms.Panel()
        Me.btnPrintTasks = New System.Windows.Forms.Button()
        Me.chkIncludeClosedTasks = New System.Windows.Forms.CheckBox()
        Me.btnSequenceSearch = New System.Windows.Forms.Button()
        Me.tabMinutesActions = New System.Windows.Forms.TabControl()
        Me.tbpMinutes = New System.Windows.Forms.TabPage()
        Me.grpMinutesList = New System.Windows.Forms.GroupBox()
        Me.lvwMinutesList = New System.Windows.Forms.ListView()
        Me.lvcColumn1 = New System.Windows.Forms.ColumnHeader()
        Me.lvcColumn2 = New System.Windows.Forms.ColumnHeader()
        Me.lvcColumn3 = New System.Windows.Forms.ColumnHeader()
        Me.lvcColumn4 = New System.Windows.Forms.ColumnHeader()
        Me.btnMinutesNew = New System.Windows.Forms.Button()
        Me.btnMinutesRemove = New System.Windows.Forms.Button()
        Me.grpMinutesDetails = New System.Windows.Forms.GroupBox()
        Me.txtMeetingCode = New System.Windows.Forms.TextBox()
        Me.lblControl24 = New System.Windows.Forms.Label()
        Me.cboMeetingMinutesCreatedBy = New System.Windows.Forms.ComboBox()
        Me.lblControl13 = New System.Windows.Forms.Label()
        Me.dtpMeetingExpectedStart = New System.Windows.Forms.DateTimePicker()
        Me.dtpMeetingActualStart = New System.Windows.Forms.DateTimePicker()
        Me.dtpMeetingExpectedEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtpMeetingActualEnd = New System.Windows.Forms.DateTimePicker()
        Me.txtMeetingActualLocation = New System.Windows.Forms.TextBox()
        Me.lblControl7 = New System.Windows.Forms.Label()
        Me.lblControl10 = New System.Windows.Forms.Label()
        Me.lblControl9 = New System.Windows.Forms.Label()
        Me.dtpMeetingDate = New System.Windows.Forms.DateTimePicker()
        Me.lblControl8 = New System.Windows.Forms.Label()
        Me.lblControl11 = New System.Windows.Forms.Label()
        Me.lblControl12 = New System.Windows.Forms.Label()
        Me.grpMeetingAttendees = New System.Windows.Forms.GroupBox()
        Me.txtMeetingCost = New System.Windows.Forms.TextBox()
        Me.lblControl27 = New System.Windows.Forms.Label()
        Me.dtgMeetingAttendees = New System.Windows.Forms.DataGrid()
        Me.btnMinutesAttendeesAdd = New System.Windows.Forms.Button()
        Me.btnMinutesAttendeesRemove = New System.Windows.Forms.Button()
        Me.cboMinutesAttendees = New System.Windows.Forms.ComboBox()
        Me.lblControl14 = New System.Windows.Forms.Label()
        Me.btnCheckOutlook = New System.Windows.Forms.Button()
        Me.grpMeetingSequenceDetails = New System.Windows.Forms.GroupBox()
        Me.cboSequenceWeekDay = New System.Windows.Forms.ComboBox()
        Me.lblSequenceDay = New System.Windows.Forms.Label()
        Me.cboSequenceDay = New System.Windows.Forms.ComboBox()
        Me.txtSelectionId = New System.Windows.Forms.TextBox()
        Me.txtSequenceId = New System.Windows.Forms.TextBox()
        Me.cboSequenceFrequency = New System.Windows.Forms.ComboBox()
        Me.txtSequenceTitle = New System.Windows.Forms.TextBox()
        Me.lblControl2 = New System.Windows.Forms.Label()
        Me.txtSequenceDefaultLocation = New System.Windows.Forms.TextBox()
        Me.lblControl5 = New System.Windows.Forms.Label()
        Me.txtSequenceLevelName = New System.Windows.Forms.TextBox()
        Me.lblLevelType = New System.Windows.Forms.Label()
        Me.lblControl4 = New System.Windows.Forms.Label()
        Me.dtpSequenceInitialDate = New System.Windows.Forms.DateTimePicker()
        Me.lblControl3 = New System.Windows.Forms.Label()
        Me.txtSequencePurpose = New System.Windows.Forms.TextBox()
        Me.lblControl1 = New System.Windows.Forms.Label()
        Me.txtSequenceDateText = New System.Windows.Forms.TextBox()
        Me.tbpActions = New System.Windows.Forms.TabPage()
        Me.lvwActionsList = New System.Windows.Forms.ListView()
        Me.lvcActions1 = New System.Windows.Forms.ColumnHeader()
        Me.lvcActions2 = New System.Windows.Forms.ColumnHeader()
        Me.lvcActions2a = New System.Windows.Forms.ColumnHeader()
        Me.lvcActions3 = New System.Windows.Forms.ColumnHeader()
        Me.lvcActions4 = New System.Windows.Forms.ColumnHeader()
        Me.lvcActions5 = New System.Windows.Forms.ColumnHeader()
        Me.lvcActions6 = New System.Windows.Forms.ColumnHeader()
        Me.lvcActions7 = New System.Windows.Forms.ColumnHeader()
        Me.grpActionDetails = New System.Windows.Forms.GroupBox()
        Me.txtActionMeetingCode = New System.Windows.Forms.TextBox()
        Me.lblControl26 = New System.Windows.Forms.Label()
        Me.dtgActionUpdates = New System.Windows.Forms.DataGrid()
        Me.btnAssignActionTask = New System.Windows.Forms.Button()
        Me.cboActionStatus = New System.Windows.Forms.ComboBox()
        Me.lblControl22 = New System.Windows.Forms.Label()
        Me.cboActionPriority = New System.Windows.Forms.ComboBox()
        Me.cboActionOwner = New System.Windows.Forms.ComboBox()
        Me.lblControl17 = New System.Windows.Forms.Label()
        Me.dtpActionCompletion = New System.Windows.Forms.DateTimePicker()
        Me.dtpActionTarget = New System.Windows.Forms.DateTimePicker()
        Me.txtActionCode = New System.Windows.Forms.TextBox()
        Me.lblControl15 = New System.Windows.Forms.Label()
        Me.lblControl16 = New System.Windows.Forms.Label()
        Me.dtpActionCreated = New System.Windows.Forms.DateTimePicker()
        Me.lblControl19 = New System.Windows.Forms.Label()
        Me.lblControl20 = New System.Windows.Forms.Label()
        Me.lblControl21 = New System.Windows.Forms.Label()
        Me.txtActionDetails = New System.Windows.Forms.TextBox()
        Me.lblControl18 = New System.Windows.Forms.Label()
        Me.lblControl23 = New System.Windows.Forms.Label()
        Me.btnActionNew = New System.Windows.Forms.Button()
        Me.btnActionUpdate = New System.Windows.Forms.Button()
        Me.btnActionRemove = New System.Windows.Forms.Button()
        Me.tbpNotes = New System.Windows.Forms.TabPage()
        Me.grpSequenceNotes = New System.Windows.Forms.GroupBox()
        Me.txtMeetingNotes = New System.Windows.Forms.TextBox()
        Me.tbpDocuments = New System.Windows.Forms.TabPage()
        Me.btnDocumentsUpdate = New System.Windows.Forms.Button()
        Me.btnDocumentsRemove = New System.Windows.Forms.Button()
        Me.btnDocumentsNew = New System.Windows.Forms.Button()
        Me.grpDocuments = New System.Windows.Forms.GroupBox()
        Me.lblControl35 = New System.Windows.Forms.Label()
        Me.dtpDocumentDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpDocumentDateAdded = New System.Windows.Forms.DateTimePicker()
        Me.txtDocumentVersion = New System.Windows.Forms.TextBox()
        Me.lblControl36 = New System.Windows.Forms.Label()
        Me.lblControl34 = New System.Windows.Forms.Label()
        Me.cboDocumentAuthor = New System.Windows.Forms.ComboBox()
        Me.lblControl33 = New System.Windows.Forms.Label()
        Me.btnFindDocument = New System.Windows.Forms.Button()
        Me.lblControl31 = New System.Windows.Forms.Label()
        Me.txtDocumentPath = New System.Windows.Forms.TextBox()
        Me.txtDocumentName = New System.Windows.Forms.TextBox()
        Me.txtDocumentDesc = New System.Windows.Forms.TextBox()
        Me.lblControl32 = New System.Windows.Forms.Label()
        Me.lblControl30 = New System.Windows.Forms.Label()
        Me.txtDocumentId = New System.Windows.Forms.TextBox()
        Me.lvwDocuments = New System.Windows.Forms.ListView()
        Me.lvcProgDocs1 = New System.Windows.Forms.ColumnHeader()
        Me.lvcProgDocs2 = New System.Windows.Forms.ColumnHeader()
        Me.lvcProgDocs3 = New System.Windows.Forms.ColumnHeader()
        Me.lvcProgDocs4 = New System.Windows.Forms.ColumnHeader()
        Me.lvcProgDocs5 = New System.Windows.Forms.ColumnHeader()
        Me.lvcProgDocs6 = New System.Windows.Forms.ColumnHeader()
        Me.lvcProgDocs7 = New System.Windows.Forms.ColumnHeader()
        Me.lvcProgDocs8 = New System.Windows.Forms.ColumnHeader()
        Me.tabWelleRioTasks = New System.Windows.Forms.TabControl()
        Me.tbpPortfolioTasks = New System.Windows.Forms.TabPage()
        Me.lvwTasks = New System.Windows.Forms.ListView()
        Me.lvcTasks1 = New System.Windows.Forms.ColumnHeader()
        Me.lvcTasks2 = New System.Windows.Forms.ColumnHeader()
        Me.lvcTasks3 = New System.Windows.Forms.ColumnHeader()
        Me.lvcTasks4 = New System.Windows.Forms.ColumnHeader()
        Me.lvcTasks5 = New System.Windows.Forms.ColumnHeader()
        Me.lvcTasks6 = New System.Windows.Forms.ColumnHeader()
        Me.lvcTasks7 = New System.Windows.Forms.ColumnHeader()
        Me.lvcTasks8 = New System.Windows.Forms.ColumnHeader()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.lblCurrentTitle = New System.Windows.Forms.Label()
        Me.btnStatus = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnRemoveTask = New System.Windows.Forms.Button()
        Me.btnOpen = New System.Windows.Forms.Button()
        CType(Me.sbrMainPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbrMainPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbrMainPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMainCentre.SuspendLayout()
        Me.grpTreeviewLogo.SuspendLayout()
        Me.grpTreeview.SuspendLayout()
        Me.pnlWelleRio.SuspendLayout()
        Me.tabMinutesActions.SuspendLayout()
        Me.tbpMinutes.SuspendLayout()
        Me.grpMinutesList.SuspendLayout()
        Me.grpMinutesDetails.SuspendLayout()
        Me.grpMeetingAttendees.SuspendLayout()
        CType(Me.dtgMeetingAttendees, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMeetingSequenceDetails.SuspendLayout()
        Me.tbpActions.SuspendLayout()
        Me.grpActionDetails.SuspendLayout()
        CType(Me.dtgActionUpdates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpNotes.SuspendLayout()
        Me.grpSequenceNotes.SuspendLayout()
        Me.tbpDocuments.SuspendLayout()
        Me.grpDocuments.SuspendLayout()
        Me.tabWelleRioTasks.SuspendLayout()
        Me.tbpPortfolioTasks.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainFile, Me.mnuMainEdit, Me.mnuMainTools, Me.mnuMainReporting, Me.mnuMainTasks, Me.mnuMainHelp})
        '
        'mnuMainFile
        '
        Me.mnuMainFile.Index = 0
        Me.mnuMainFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainNew, Me.mnuMainOpen, Me.mnuMainSpr1, Me.mnuMainSave, Me.mnuMainSpr2, Me.mnuMainPrint, Me.mnuMainSpr3, Me.mnuMainExit})
        Me.mnuMainFile.Text = "&File"
        '
        'mnuMainNew
        '
        Me.mnuMainNew.Index = 0
        Me.mnuMainNew.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainNewMinutes, Me.mnuMainNewProg, Me.mnuMainNewSubProg, Me.mnuMainNewProject, Me.mnuMainNewSubProject, Me.mnuMainNewInitiative, Me.mnuMainNewOrganisation})
        Me.mnuMainNew.ShowShortcut = False
        Me.mnuMainNew.Text = "&New"
        '
        'mnuMainNewMinutes
        '
        Me.mnuMainNewMinutes.Index = 0
        Me.mnuMainNewMinutes.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuMainNewMinutes.ShowShortcut = False
        Me.mnuMainNewMinutes.Text = "Minutes"
        Me.mnuMainNewMinutes.Visible = False
        '
        'mnuMainNewProg
        '
        Me.mnuMainNewProg.Index = 1
        Me.mnuMainNewProg.Text = "Programme"
        '
        'mnuMainNewSubProg
        '
        Me.mnuMainNewSubProg.Index = 2
        Me.mnuMainNewSubProg.Text = "Sub Programme"
        '
        'mnuMainNewProject
        '
        Me.mnuMainNewProject.Index = 3
        Me.mnuMainNewProject.Text = "Project"
        '
        'mnuMainNewSubProject
        '
        Me.mnuMainNewSubProject.Index = 4
        Me.mnuMainNewSubProject.Text = "Sub Project"
        '
        'mnuMainNewInitiative
        '
        Me.mnuMainNewInitiative.Index = 5
        Me.mnuMainNewInitiative.Text = "Initiative"
        '
        'mnuMainNewOrganisation
        '
        Me.mnuMainNewOrganisation.Index = 6
        Me.mnuMainNewOrganisation.Text = "Organisation Level"
        '
        'mnuMainOpen
        '
        Me.mnuMainOpen.Index = 1
        Me.mnuMainOpen.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainOpenMinutes})
        Me.mnuMainOpen.ShowShortcut = False
        Me.mnuMainOpen.Text = "&Open"
        '
        'mnuMainOpenMinutes
        '
        Me.mnuMainOpenMinutes.Index = 0
        Me.mnuMainOpenMinutes.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuMainOpenMinutes.ShowShortcut = False
        Me.mnuMainOpenMinutes.Text = "Minutes"
        '
        'mnuMainSpr1
        '
        Me.mnuMainSpr1.Index = 2
        Me.mnuMainSpr1.Text = "-"
        '
        'mnuMainSave
        '
        Me.mnuMainSave.Index = 3
        Me.mnuMainSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuMainSave.Text = "&Save"
        '
        'mnuMainSpr2
        '
        Me.mnuMainSpr2.Index = 4
        Me.mnuMainSpr2.Text = "-"
        '
        'mnuMainPrint
        '
        Me.mnuMainPrint.Enabled = False
        Me.mnuMainPrint.Index = 5
        Me.mnuMainPrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuMainPrint.Text = "&Print"
        '
        'mnuMainSpr3
        '
        Me.mnuMainSpr3.Index = 6
        Me.mnuMainSpr3.Text = "-"
        '
        'mnuMainExit
        '
        Me.mnuMainExit.Index = 7
        Me.mnuMainExit.Text = "&Exit"
        '
        'mnuMainEdit
        '
        Me.mnuMainEdit.Index = 1
        Me.mnuMainEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainCopy, Me.mnuMainCut, Me.mnuMainPaste})
        Me.mnuMainEdit.Text = "&Edit"
        Me.mnuMainEdit.Visible = False
        '
        'mnuMainCopy
        '
        Me.mnuMainCopy.Index = 0
        Me.mnuMainCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuMainCopy.Text = "&Copy"
        '
        'mnuMainCut
        '
        Me.mnuMainCut.Index = 1
        Me.mnuMainCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuMainCut.Text = "Cu&t"
        '
        'mnuMainPaste
        '
        Me.mnuMainPaste.Index = 2
        Me.mnuMainPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mnuMainPaste.Text = "&Paste"
        '
        'mnuMainTools
        '
        Me.mnuMainTools.Index = 2
        Me.mnuMainTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainMaint, Me.mnuMainAudit})
        Me.mnuMainTools.Text = "&Tools"
        '
        'mnuMainMaint
        '
        Me.mnuMainMaint.Index = 0
        Me.mnuMainMaint.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainUserMaint, Me.mnuMainPersonnel})
        Me.mnuMainMaint.Text = "&Maintenance"
        '
        'mnuMainUserMaint
        '
        Me.mnuMainUserMaint.Index = 0
        Me.mnuMainUserMaint.Text = "&User Maintenance"
        '
        'mnuMainPersonnel
        '
        Me.mnuMainPersonnel.Index = 1
        Me.mnuMainPersonnel.Text = "&Personnel Table"
        '
        'mnuMainAudit
        '
        Me.mnuMainAudit.Index = 1
        Me.mnuMainAudit.Text = "&Audit Trail"
        '
        'mnuMainReporting
        '
        Me.mnuMainReporting.Index = 3
        Me.mnuMainReporting.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainReportsMeetingTasks, Me.mnuMainReportsMeetingList1, Me.mnuMainReportsMeetingList2})
        Me.mnuMainReporting.Text = "&Reporting"
        '
        'mnuMainReportsMeetingTasks
        '
        Me.mnuMainReportsMeetingTasks.Index = 0
        Me.mnuMainReportsMeetingTasks.Text = "Overdue Meeting &Tasks"
        '
        'mnuMainReportsMeetingList1
        '
        Me.mnuMainReportsMeetingList1.Index = 1
        Me.mnuMainReportsMeetingList1.Text = "&Programme / Project Overview"
        Me.mnuMainReportsMeetingList1.Visible = False
        '
        'mnuMainReportsMeetingList2
        '
        Me.mnuMainReportsMeetingList2.Index = 2
        Me.mnuMainReportsMeetingList2.Text = "&Organisation Level Overview"
        Me.mnuMainReportsMeetingList2.Visible = False
        '
        'mnuMainTasks
        '
        Me.mnuMainTasks.Index = 4
        Me.mnuMainTasks.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainTasksPersonnel, Me.mnuPrintTasks, Me.mnuMainTasksManager})
        Me.mnuMainTasks.Text = "Tas&ks"
        '
        'mnuMainTasksPersonnel
        '
        Me.mnuMainTasksPersonnel.Index = 0
        Me.mnuMainTasksPersonnel.Text = "&Task List"
        '
        'mnuPrintTasks
        '
        Me.mnuPrintTasks.Index = 1
        Me.mnuPrintTasks.Text = "&Print Task List"
        '
        'mnuMainTasksManager
        '
        Me.mnuMainTasksManager.Index = 2
        Me.mnuMainTasksManager.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainTasksAll})
        Me.mnuMainTasksManager.Text = "&Management Tasks"
        Me.mnuMainTasksManager.Visible = False
        '
        'mnuMainTasksAll
        '
        Me.mnuMainTasksAll.Index = 0
        Me.mnuMainTasksAll.Text = "&All Tasks"
        '
        'mnuMainHelp
        '
        Me.mnuMainHelp.Index = 5
        Me.mnuMainHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMainAbout})
        Me.mnuMainHelp.Text = "&Help"
        '
        'mnuMainAbout
        '
        Me.mnuMainAbout.Index = 0
        Me.mnuMainAbout.Text = "&About welleRio"
        '
        'cmuToolbarNew
        '
        Me.cmuToolbarNew.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolbarNewProg, Me.mnuToolbarNewSubProg, Me.mnuToolbarNewProject, Me.mnuToolbarNewSubProject, Me.mnuToolbarNewInitiative, Me.mnuToolbarNewOrganisation})
        '
        'mnuToolbarNewProg
        '
        Me.mnuToolbarNewProg.Index = 0
        Me.mnuToolbarNewProg.Text = "New &Programme"
        '
        'mnuToolbarNewSubProg
        '
        Me.mnuToolbarNewSubProg.Index = 1
        Me.mnuToolbarNewSubProg.Text = "New &Sub Programme"
        '
        'mnuToolbarNewProject
        '
        Me.mnuToolbarNewProject.Index = 2
        Me.mnuToolbarNewProject.Text = "New &Project"
        '
        'mnuToolbarNewSubProject
        '
        Me.mnuToolbarNewSubProject.Index = 3
        Me.mnuToolbarNewSubProject.Text = "New Su&b Project"
        '
        'mnuToolbarNewInitiative
        '
        Me.mnuToolbarNewInitiative.Index = 4
        Me.mnuToolbarNewInitiative.Text = "New &Initiative"
        '
        'mnuToolbarNewOrganisation
        '
        Me.mnuToolbarNewOrganisation.Index = 5
        Me.mnuToolbarNewOrganisation.Text = "New &Organisation Level"
        '
        'cmuToolbarOpen
        '
        Me.cmuToolbarOpen.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolbarOpenProg, Me.mnuToolbarOpenSubProg, Me.mnuToolbarOpenProject, Me.mnuToolbarOpenSubProject, Me.mnuToolbarOpenInitiative, Me.mnuToolbarOpenOrganisation})
        '
        'mnuToolbarOpenProg
        '
        Me.mnuToolbarOpenProg.Index = 0
        Me.mnuToolbarOpenProg.Text = "Open &Programme"
        '
        'mnuToolbarOpenSubProg
        '
        Me.mnuToolbarOpenSubProg.Index = 1
        Me.mnuToolbarOpenSubProg.Text = "Open &Sub Programme"
        '
        'mnuToolbarOpenProject
        '
        Me.mnuToolbarOpenProject.Index = 2
        Me.mnuToolbarOpenProject.Text = "Open Pro&ject"
        '
        'mnuToolbarOpenSubProject
        '
        Me.mnuToolbarOpenSubProject.Index = 3
        Me.mnuToolbarOpenSubProject.Text = "Open Su&b Project"
        '
        'mnuToolbarOpenInitiative
        '
        Me.mnuToolbarOpenInitiative.Index = 4
        Me.mnuToolbarOpenInitiative.Text = "Open &Initiative"
        '
        'mnuToolbarOpenOrganisation
        '
        Me.mnuToolbarOpenOrganisation.Index = 5
        Me.mnuToolbarOpenOrganisation.Text = "Open &Organisation Level"
        Me.mnuToolbarOpenOrganisation.Visible = False
        '
        'imgListToolBar
        '
        Me.imgListToolBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgListToolBar.ImageStream = CType(resources.GetObject("imgListToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListToolBar.TransparentColor = System.Drawing.Color.Empty
        '
        'sbrMain
        '
        Me.sbrMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbrMain.Location = New System.Drawing.Point(0, 692)
        Me.sbrMain.Name = "sbrMain"
        Me.sbrMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbrMainPanel1, Me.sbrMainPanel2, Me.sbrMainPanel3})
        Me.sbrMain.ShowPanels = True
        Me.sbrMain.Size = New System.Drawing.Size(1018, 23)
        Me.sbrMain.TabIndex = 1
        '
        'sbrMainPanel1
        '
        Me.sbrMainPanel1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbrMainPanel1.MinWidth = 140
        Me.sbrMainPanel1.Width = 140
        '
        'sbrMainPanel2
        '
        Me.sbrMainPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbrMainPanel2.Width = 762
        '
        'sbrMainPanel3
        '
        Me.sbrMainPanel3.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        '
        'splMainLeft
        '
        Me.splMainLeft.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.splMainLeft.Enabled = False
        Me.splMainLeft.Location = New System.Drawing.Point(0, 0)
        Me.splMainLeft.Name = "splMainLeft"
        Me.splMainLeft.Size = New System.Drawing.Size(4, 692)
        Me.splMainLeft.TabIndex = 3
        Me.splMainLeft.TabStop = False
        '
        'ntiNotifyIcon
        '
        Me.ntiNotifyIcon.ContextMenu = Me.cmuNotifyIcon
        Me.ntiNotifyIcon.Icon = CType(resources.GetObject("ntiNotifyIcon.Icon"), System.Drawing.Icon)
        Me.ntiNotifyIcon.Text = "lornero WelleRio"
        Me.ntiNotifyIcon.Visible = True
        '
        'cmuNotifyIcon
        '
        Me.cmuNotifyIcon.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNotifyShow})
        '
        'mnuNotifyShow
        '
        Me.mnuNotifyShow.DefaultItem = True
        Me.mnuNotifyShow.Index = 0
        Me.mnuNotifyShow.Text = "Show Lornero welleRio"
        '
        'tbrSpace4
        '
        Me.tbrSpace4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'cmuTreeviewMain
        '
        Me.cmuTreeviewMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTreeviewNew, Me.mnuTreeviewOpenNode, Me.mnuTreeviewSeparator0, Me.mnuTreeViewObjectives, Me.mnuTreeviewSeparator1a, Me.mnuTreeviewMinutes, Me.mnuTreeviewSeparator1, Me.mnuTreeviewOpenProg, Me.mnuTreeviewOpenSubProg, Me.mnuTreeviewOpenProject, Me.mnuTreeviewOpenSubProject, Me.mnuTreeviewOpenInitiative, Me.mnuTreeviewSeparator2, Me.mnuTreeviewRename, Me.mnuTreeviewDelete, Me.mnuTreeviewMove})
        '
        'mnuTreeviewNew
        '
        Me.mnuTreeviewNew.Index = 0
        Me.mnuTreeviewNew.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTreeviewNewMeeting, Me.mnuTreeviewSeparator3, Me.mnuTreeviewNewProg, Me.mnuTreeviewNewSubProgramme, Me.mnuTreeviewNewProject, Me.mnuTreeviewNewSubProject, Me.mnuTreeviewNewInitiative, Me.mnuTreeviewNewOrganisation})
        Me.mnuTreeviewNew.Text = "New"
        '
        'mnuTreeviewNewMeeting
        '
        Me.mnuTreeviewNewMeeting.Index = 0
        Me.mnuTreeviewNewMeeting.Text = "Meeting"
        '
        'mnuTreeviewSeparator3
        '
        Me.mnuTreeviewSeparator3.Index = 1
        Me.mnuTreeviewSeparator3.Text = "-"
        '
        'mnuTreeviewNewProg
        '
        Me.mnuTreeviewNewProg.Index = 2
        Me.mnuTreeviewNewProg.Text = "Programme"
        '
        'mnuTreeviewNewSubProgramme
        '
        Me.mnuTreeviewNewSubProgramme.Index = 3
        Me.mnuTreeviewNewSubProgramme.Text = "Sub Programme"
        '
        'mnuTreeviewNewProject
        '
        Me.mnuTreeviewNewProject.Index = 4
        Me.mnuTreeviewNewProject.Text = "Project"
        '
        'mnuTreeviewNewSubProject
        '
        Me.mnuTreeviewNewSubProject.Index = 5
        Me.mnuTreeviewNewSubProject.Text = "Sub Project"
        '
        'mnuTreeviewNewInitiative
        '
        Me.mnuTreeviewNewInitiative.Index = 6
        Me.mnuTreeviewNewInitiative.Text = "Initiative"
        '
        'mnuTreeviewNewOrganisation
        '
        Me.mnuTreeviewNewOrganisation.Index = 7
        Me.mnuTreeviewNewOrganisation.Text = "Organisation Level"
        '
        'mnuTreeviewOpenNode
        '
        Me.mnuTreeviewOpenNode.Index = 1
        Me.mnuTreeviewOpenNode.Text = "Open"
        Me.mnuTreeviewOpenNode.Visible = False
        '
        'mnuTreeviewSeparator0
        '
        Me.mnuTreeviewSeparator0.Index = 2
        Me.mnuTreeviewSeparator0.Text = "-"
        Me.mnuTreeviewSeparator0.Visible = False
        '
        'mnuTreeViewObjectives
        '
        Me.mnuTreeViewObjectives.Index = 3
        Me.mnuTreeViewObjectives.Text = "Strategy && Objectives "
        Me.mnuTreeViewObjectives.Visible = False
        '
        'mnuTreeviewSeparator1a
        '
        Me.mnuTreeviewSeparator1a.Index = 4
        Me.mnuTreeviewSeparator1a.Text = "-"
        Me.mnuTreeviewSeparator1a.Visible = False
        '
        'mnuTreeviewMinutes
        '
        Me.mnuTreeviewMinutes.Index = 5
        Me.mnuTreeviewMinutes.Text = "Find Minutes && Actions"
        '
        'mnuTreeviewSeparator1
        '
        Me.mnuTreeviewSeparator1.Index = 6
        Me.mnuTreeviewSeparator1.Text = "-"
        Me.mnuTreeviewSeparator1.Visible = False
        '
        'mnuTreeviewOpenProg
        '
        Me.mnuTreeviewOpenProg.Index = 7
        Me.mnuTreeviewOpenProg.Text = "Programme Search"
        Me.mnuTreeviewOpenProg.Visible = False
        '
        'mnuTreeviewOpenSubProg
        '
        Me.mnuTreeviewOpenSubProg.Index = 8
        Me.mnuTreeviewOpenSubProg.Text = "Sub Programme Search"
        Me.mnuTreeviewOpenSubProg.Visible = False
        '
        'mnuTreeviewOpenProject
        '
        Me.mnuTreeviewOpenProject.Index = 9
        Me.mnuTreeviewOpenProject.Text = "Project Search"
        Me.mnuTreeviewOpenProject.Visible = False
        '
        'mnuTreeviewOpenSubProject
        '
        Me.mnuTreeviewOpenSubProject.Index = 10
        Me.mnuTreeviewOpenSubProject.Text = "Sub Project Search"
        Me.mnuTreeviewOpenSubProject.Visible = False
        '
        'mnuTreeviewOpenInitiative
        '
        Me.mnuTreeviewOpenInitiative.Index = 11
        Me.mnuTreeviewOpenInitiative.Text = "Initiative Search"
        Me.mnuTreeviewOpenInitiative.Visible = False
        '
        'mnuTreeviewSeparator2
        '
        Me.mnuTreeviewSeparator2.Index = 12
        Me.mnuTreeviewSeparator2.Text = "-"
        Me.mnuTreeviewSeparator2.Visible = False
        '
        'mnuTreeviewRename
        '
        Me.mnuTreeviewRename.Index = 13
        Me.mnuTreeviewRename.Text = "Details"
        Me.mnuTreeviewRename.Visible = False
        '
        'mnuTreeviewDelete
        '
        Me.mnuTreeviewDelete.Index = 14
        Me.mnuTreeviewDelete.Text = "Delete"
        Me.mnuTreeviewDelete.Visible = False
        '
        'mnuTreeviewMove
        '
        Me.mnuTreeviewMove.Index = 15
        Me.mnuTreeviewMove.Text = "Move"
        '
        'imgListTreeviews
        '
        Me.imgListTreeviews.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgListTreeviews.ImageStream = CType(resources.GetObject("imgListTreeviews.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListTreeviews.TransparentColor = System.Drawing.Color.Transparent
        '
        'imgListLarge
        '
        Me.imgListLarge.ImageSize = New System.Drawing.Size(32, 32)
        Me.imgListLarge.ImageStream = CType(resources.GetObject("imgListLarge.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListLarge.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(214, Byte), Integer))
        '
        'btnGenerateMinutesDocument
        '
        Me.btnGenerateMinutesDocument.BackColor = System.Drawing.SystemColors.Control
        Me.btnGenerateMinutesDocument.ForeColor = System.Drawing.Color.Blue
        Me.btnGenerateMinutesDocument.Location = New System.Drawing.Point(16, 504)
        Me.btnGenerateMinutesDocument.Name = "btnGenerateMinutesDocument"
        Me.btnGenerateMinutesDocument.Size = New System.Drawing.Size(112, 23)
        Me.btnGenerateMinutesDocument.TabIndex = 2
        Me.btnGenerateMinutesDocument.Tag = ""
        Me.btnGenerateMinutesDocument.Text = "Generate Minutes"
        Me.ttpPortfolioProgramme.SetToolTip(Me.btnGenerateMinutesDocument, "Genarate a set of minutes for selected meeting")
        '
        'btnDistributeMinutes
        '
        Me.btnDistributeMinutes.BackColor = System.Drawing.SystemColors.Control
        Me.btnDistributeMinutes.ForeColor = System.Drawing.Color.Blue
        Me.btnDistributeMinutes.Location = New System.Drawing.Point(136, 504)
        Me.btnDistributeMinutes.Name = "btnDistributeMinutes"
        Me.btnDistributeMinutes.Size = New System.Drawing.Size(112, 23)
        Me.btnDistributeMinutes.TabIndex = 3
        Me.btnDistributeMinutes.Tag = ""
        Me.btnDistributeMinutes.Text = "Distribute Minutes"
        Me.ttpPortfolioProgramme.SetToolTip(Me.btnDistributeMinutes, "Distribute a set of minutes document to selected attendees")
        '
        'erpErrorProvider
        '
        Me.erpErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.erpErrorProvider.ContainerControl = Me
        Me.erpErrorProvider.DataMember = ""
        '
        'tbrMain
        '
        Me.tbrMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbrMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbrSpace, Me.tbrMainNew, Me.tbrSpace2, Me.tbrMainOpen, Me.tbrSpace5, Me.tbrMainSave, Me.tbrMainPrint, Me.tbrMainPreview, Me.tbrSpace3, Me.tbrMainCut, Me.tbrMainCopy, Me.tbrMainPaste, Me.tbrSpace6, Me.tbrListviewDetails, Me.tbrGraphicDisplay, Me.tbrSpace7, Me.tbrMSProject, Me.tbrMainTasks, Me.tbrSpace8})
        Me.tbrMain.DropDownArrows = True
        Me.tbrMain.ImageList = Me.imgListToolBar
        Me.tbrMain.Location = New System.Drawing.Point(4, 0)
        Me.tbrMain.Name = "tbrMain"
        Me.tbrMain.ShowToolTips = True
        Me.tbrMain.Size = New System.Drawing.Size(1014, 28)
        Me.tbrMain.TabIndex = 0
        '
        'tbrSpace
        '
        Me.tbrSpace.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbrMainNew
        '
        Me.tbrMainNew.DropDownMenu = Me.cmuToolbarNew
        Me.tbrMainNew.ImageIndex = 0
        Me.tbrMainNew.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbrMainNew.Tag = "New"
        Me.tbrMainNew.ToolTipText = "New"
        '
        'tbrSpace2
        '
        Me.tbrSpace2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbrMainOpen
        '
        Me.tbrMainOpen.ImageIndex = 1
        Me.tbrMainOpen.Tag = "Open"
        Me.tbrMainOpen.ToolTipText = "Open Minutes"
        '
        'tbrSpace5
        '
        Me.tbrSpace5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbrMainSave
        '
        Me.tbrMainSave.ImageIndex = 7
        Me.tbrMainSave.Tag = "Save"
        Me.tbrMainSave.ToolTipText = "Save"
        '
        'tbrMainPrint
        '
        Me.tbrMainPrint.Enabled = False
        Me.tbrMainPrint.ImageIndex = 11
        Me.tbrMainPrint.Tag = "Print"
        Me.tbrMainPrint.ToolTipText = "Print"
        Me.tbrMainPrint.Visible = False
        '
        'tbrMainPreview
        '
        Me.tbrMainPreview.Enabled = False
        Me.tbrMainPreview.ImageIndex = 4
        Me.tbrMainPreview.Tag = "Preview"
        Me.tbrMainPreview.ToolTipText = "Print Preview"
        Me.tbrMainPreview.Visible = False
        '
        'tbrSpace3
        '
        Me.tbrSpace3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbrMainCut
        '
        Me.tbrMainCut.ImageIndex = 9
        Me.tbrMainCut.Tag = "Cut"
        Me.tbrMainCut.ToolTipText = "Cut"
        Me.tbrMainCut.Visible = False
        '
        'tbrMainCopy
        '
        Me.tbrMainCopy.ImageIndex = 8
        Me.tbrMainCopy.Tag = "Copy"
        Me.tbrMainCopy.ToolTipText = "Copy"
        Me.tbrMainCopy.Visible = False
        '
        'tbrMainPaste
        '
        Me.tbrMainPaste.ImageIndex = 3
        Me.tbrMainPaste.Tag = "Paste"
        Me.tbrMainPaste.ToolTipText = "Paste"
        Me.tbrMainPaste.Visible = False
        '
        'tbrSpace6
        '
        Me.tbrSpace6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbrSpace6.Visible = False
        '
        'tbrListviewDetails
        '
        Me.tbrListviewDetails.ImageIndex = 13
        Me.tbrListviewDetails.Tag = "Listview"
        Me.tbrListviewDetails.ToolTipText = "Detailed Portfolio List"
        Me.tbrListviewDetails.Visible = False
        '
        'tbrGraphicDisplay
        '
        Me.tbrGraphicDisplay.ImageIndex = 12
        Me.tbrGraphicDisplay.Tag = "Bubbles"
        Me.tbrGraphicDisplay.ToolTipText = "Bubble Chart"
        Me.tbrGraphicDisplay.Visible = False
        '
        'tbrSpace7
        '
        Me.tbrSpace7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbrSpace7.Visible = False
        '
        'tbrMSProject
        '
        Me.tbrMSProject.ImageIndex = 14
        Me.tbrMSProject.Tag = "MSProject"
        Me.tbrMSProject.ToolTipText = "Microsoft Project"
        Me.tbrMSProject.Visible = False
        '
        'tbrMainTasks
        '
        Me.tbrMainTasks.ImageIndex = 15
        Me.tbrMainTasks.Tag = "Tasks"
        Me.tbrMainTasks.ToolTipText = "Tasks"
        '
        'tbrSpace8
        '
        Me.tbrSpace8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'pnlMainCentre
        '
        Me.pnlMainCentre.BackColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.pnlMainCentre.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMainCentre.Controls.Add(Me.grpTreeviewLogo)
        Me.pnlMainCentre.Controls.Add(Me.grpTreeview)
        Me.pnlMainCentre.Controls.Add(Me.lblVelvidex)
        Me.pnlMainCentre.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMainCentre.Location = New System.Drawing.Point(4, 28)
        Me.pnlMainCentre.Name = "pnlMainCentre"
        Me.pnlMainCentre.Size = New System.Drawing.Size(285, 664)
        Me.pnlMainCentre.TabIndex = 15
        '
        'grpTreeviewLogo
        '
        Me.grpTreeviewLogo.Controls.Add(Me.lblTreeviewHeader)
        Me.grpTreeviewLogo.Controls.Add(Me.lblTreeviewHeader2)
        Me.grpTreeviewLogo.Location = New System.Drawing.Point(8, 4)
        Me.grpTreeviewLogo.Name = "grpTreeviewLogo"
        Me.grpTreeviewLogo.Size = New System.Drawing.Size(264, 44)
        Me.grpTreeviewLogo.TabIndex = 12
        Me.grpTreeviewLogo.TabStop = False
        '
        'lblTreeviewHeader
        '
        Me.lblTreeviewHeader.Font = New System.Drawing.Font("Arial", 17.0!, System.Drawing.FontStyle.Bold)
        Me.lblTreeviewHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.lblTreeviewHeader.Location = New System.Drawing.Point(8, 10)
        Me.lblTreeviewHeader.Name = "lblTreeviewHeader"
        Me.lblTreeviewHeader.Size = New System.Drawing.Size(248, 28)
        Me.lblTreeviewHeader.TabIndex = 0
        Me.lblTreeviewHeader.Text = "Meeting Management"
        Me.lblTreeviewHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTreeviewHeader2
        '
        Me.lblTreeviewHeader2.Font = New System.Drawing.Font("Arial", 17.0!, System.Drawing.FontStyle.Bold)
        Me.lblTreeviewHeader2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.lblTreeviewHeader2.Location = New System.Drawing.Point(136, 8)
        Me.lblTreeviewHeader2.Name = "lblTreeviewHeader2"
        Me.lblTreeviewHeader2.Size = New System.Drawing.Size(120, 28)
        Me.lblTreeviewHeader2.TabIndex = 13
        Me.lblTreeviewHeader2.Text = "Meeting Management"
        Me.lblTreeviewHeader2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTreeviewHeader2.Visible = False
        '
        'grpTreeview
        '
        Me.grpTreeview.BackColor = System.Drawing.Color.Transparent
        Me.grpTreeview.Controls.Add(Me.tvwMainLeft)
        Me.grpTreeview.Controls.Add(Me.PictureBox1)
        Me.grpTreeview.Location = New System.Drawing.Point(8, 50)
        Me.grpTreeview.Name = "grpTreeview"
        Me.grpTreeview.Size = New System.Drawing.Size(264, 548)
        Me.grpTreeview.TabIndex = 11
        Me.grpTreeview.TabStop = False
        '
        'tvwMainLeft
        '
        Me.tvwMainLeft.AllowDrop = True
        Me.tvwMainLeft.BackColor = System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(202, Byte), Integer))
        Me.tvwMainLeft.ContextMenu = Me.cmuTreeviewMain
        Me.tvwMainLeft.HideSelection = False
        Me.tvwMainLeft.ImageList = Me.imgListTreeviews
        Me.tvwMainLeft.Indent = 19
        Me.tvwMainLeft.ItemHeight = 18
        Me.tvwMainLeft.Location = New System.Drawing.Point(8, 16)
        Me.tvwMainLeft.Name = "tvwMainLeft"
        Me.tvwMainLeft.Size = New System.Drawing.Size(248, 523)
        Me.tvwMainLeft.TabIndex = 6
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(228, 50)
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'lblVelvidex
        '
        Me.lblVelvidex.BackColor = System.Drawing.Color.Transparent
        Me.lblVelvidex.Font = New System.Drawing.Font("Arial Black", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVelvidex.ForeColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.lblVelvidex.Location = New System.Drawing.Point(8, 594)
        Me.lblVelvidex.Name = "lblVelvidex"
        Me.lblVelvidex.Size = New System.Drawing.Size(264, 38)
        Me.lblVelvidex.TabIndex = 10
        Me.lblVelvidex.Text = "m i n I T s"
        Me.lblVelvidex.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'splMainRight
        '
        Me.splMainRight.BackColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.splMainRight.Enabled = False
        Me.splMainRight.Location = New System.Drawing.Point(289, 28)
        Me.splMainRight.Name = "splMainRight"
        Me.splMainRight.Size = New System.Drawing.Size(1, 664)
        Me.splMainRight.TabIndex = 16
        Me.splMainRight.TabStop = False
        Me.splMainRight.Visible = False
        '
        'pnlWelleRio
        '
        Me.pnlWelleRio.BackColor = System.Drawing.SystemColors.Control
        Me.pnlWelleRio.BackgroundImage = CType(resources.GetObject("pnlWelleRio.BackgroundImage"), System.Drawing.Image)
        Me.pnlWelleRio.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlWelleRio.Controls.Add(Me.btnPrintTasks)
        Me.pnlWelleRio.Controls.Add(Me.chkIncludeClosedTasks)
        Me.pnlWelleRio.Controls.Add(Me.btnSequenceSearch)
        Me.pnlWelleRio.Controls.Add(Me.tabMinutesActions)
        Me.pnlWelleRio.Controls.Add(Me.tabWelleRioTasks)
        Me.pnlWelleRio.Controls.Add(Me.btnBack)
        Me.pnlWelleRio.Controls.Add(Me.lblCurrentTitle)
        Me.pnlWelleRio.Controls.Add(Me.btnStatus)
        Me.pnlWelleRio.Controls.Add(Me.btnSave)
        Me.pnlWelleRio.Controls.Add(Me.btnRemoveTask)
        Me.pnlWelleRio.Controls.Add(Me.btnOpen)
        Me.pnlWelleRio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWelleRio.Location = New System.Drawing.Point(290, 28)
        Me.pnlWelleRio.Name = "pnlWelleRio"
        Me.pnlWelleRio.Size = New System.Drawing.Size(728, 664)
        Me.pnlWelleRio.TabIndex = 17
        '
        'btnPrintTasks
        '
        Me.btnPrintTasks.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrintTasks.ForeColor = System.Drawing.Color.Blue
        Me.btnPrintTasks.Location = New System.Drawing.Point(312, 604)
        Me.btnPrintTasks.Name = "btnPrintTasks"
        Me.btnPrintTasks.Size = New System.Drawing.Size(80, 23)
        Me.btnPrintTasks.TabIndex = 5
        Me.btnPrintTasks.Tag = ""
        Me.btnPrintTasks.Text = "Print Tasks"
        Me.btnPrintTasks.Visible = False
        '
        'chkIncludeClosedTasks
        '
        Me.chkIncludeClosedTasks.BackColor = System.Drawing.Color.Transparent
        Me.chkIncludeClosedTasks.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkIncludeClosedTasks.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.chkIncludeClosedTasks.Location = New System.Drawing.Point(592, 4)
        Me.chkIncludeClosedTasks.Name = "chkIncludeClosedTasks"
        Me.chkIncludeClosedTasks.Size = New System.Drawing.Size(124, 20)
        Me.chkIncludeClosedTasks.TabIndex = 2
        Me.chkIncludeClosedTasks.Text = "Include closed tasks"
        Me.chkIncludeClosedTasks.Visible = False
        '
        'btnSequenceSearch
        '
        Me.btnSequenceSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnSequenceSearch.ForeColor = System.Drawing.Color.Blue
        Me.btnSequenceSearch.Location = New System.Drawing.Point(12, 604)
        Me.btnSequenceSearch.Name = "btnSequenceSearch"
        Me.btnSequenceSearch.Size = New System.Drawing.Size(92, 23)
        Me.btnSequenceSearch.TabIndex = 3
        Me.btnSequenceSearch.Tag = ""
        Me.btnSequenceSearch.Text = "Search / New"
        '
        'tabMinutesActions
        '
        Me.tabMinutesActions.Controls.Add(Me.tbpMinutes)
        Me.tabMinutesActions.Controls.Add(Me.tbpActions)
        Me.tabMinutesActions.Controls.Add(Me.tbpNotes)
        Me.tabMinutesActions.Controls.Add(Me.tbpDocuments)
        Me.tabMinutesActions.Location = New System.Drawing.Point(10, 30)
        Me.tabMinutesActions.Name = "tabMinutesActions"
        Me.tabMinutesActions.SelectedIndex = 0
        Me.tabMinutesActions.Size = New System.Drawing.Size(704, 562)
        Me.tabMinutesActions.TabIndex = 1
        Me.tabMinutesActions.Tag = "1"
        '
        'tbpMinutes
        '
        Me.tbpMinutes.BackColor = System.Drawing.SystemColors.Control
        Me.tbpMinutes.Controls.Add(Me.grpMinutesList)
        Me.tbpMinutes.Controls.Add(Me.grpMinutesDetails)
        Me.tbpMinutes.Controls.Add(Me.grpMeetingAttendees)
        Me.tbpMinutes.Controls.Add(Me.grpMeetingSequenceDetails)
        Me.tbpMinutes.Location = New System.Drawing.Point(4, 22)
        Me.tbpMinutes.Name = "tbpMinutes"
        Me.tbpMinutes.Size = New System.Drawing.Size(696, 536)
        Me.tbpMinutes.TabIndex = 0
        Me.tbpMinutes.Text = "Minutes"
        '
        'grpMinutesList
        '
        Me.grpMinutesList.Controls.Add(Me.lvwMinutesList)
        Me.grpMinutesList.Controls.Add(Me.btnMinutesNew)
        Me.grpMinutesList.Controls.Add(Me.btnMinutesRemove)
        Me.grpMinutesList.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpMinutesList.Location = New System.Drawing.Point(8, 152)
        Me.grpMinutesList.Name = "grpMinutesList"
        Me.grpMinutesList.Size = New System.Drawing.Size(680, 104)
        Me.grpMinutesList.TabIndex = 1
        Me.grpMinutesList.TabStop = False
        Me.grpMinutesList.Text = "List of Minutes"
        '
        'lvwMinutesList
        '
        Me.lvwMinutesList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcColumn1, Me.lvcColumn2, Me.lvcColumn3, Me.lvcColumn4})
        Me.lvwMinutesList.FullRowSelect = True
        Me.lvwMinutesList.GridLines = True
        Me.lvwMinutesList.HideSelection = False
        Me.lvwMinutesList.Location = New System.Drawing.Point(16, 16)
        Me.lvwMinutesList.MultiSelect = False
        Me.lvwMinutesList.Name = "lvwMinutesList"
        Me.lvwMinutesList.Size = New System.Drawing.Size(544, 80)
        Me.lvwMinutesList.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.lvwMinutesList.TabIndex = 0
        Me.lvwMinutesList.View = System.Windows.Forms.View.Details
        '
        'lvcColumn1
        '
        Me.lvcColumn1.Text = "Meeting Ref."
        Me.lvcColumn1.Width = 100
        '
        'lvcColumn2
        '
        Me.lvcColumn2.Text = "Meeting Date"
        Me.lvcColumn2.Width = 90
        '
        'lvcColumn3
        '
        Me.lvcColumn3.Text = "Minutes Created By"
        Me.lvcColumn3.Width = 150
        '
        'lvcColumn4
        '
        Me.lvcColumn4.Text = "Location"
        Me.lvcColumn4.Width = 180
        '
        'btnMinutesNew
        '
        Me.btnMinutesNew.BackColor = System.Drawing.SystemColors.Control
        Me.btnMinutesNew.ForeColor = System.Drawing.Color.Blue
        Me.btnMinutesNew.Location = New System.Drawing.Point(592, 24)
        Me.btnMinutesNew.Name = "btnMinutesNew"
        Me.btnMinutesNew.Size = New System.Drawing.Size(72, 23)
        Me.btnMinutesNew.TabIndex = 1
        Me.btnMinutesNew.Tag = ""
        Me.btnMinutesNew.Text = "New"
        '
        'btnMinutesRemove
        '
        Me.btnMinutesRemove.BackColor = System.Drawing.SystemColors.Control
        Me.btnMinutesRemove.ForeColor = System.Drawing.Color.Blue
        Me.btnMinutesRemove.Location = New System.Drawing.Point(592, 64)
        Me.btnMinutesRemove.Name = "btnMinutesRemove"
        Me.btnMinutesRemove.Size = New System.Drawing.Size(72, 23)
        Me.btnMinutesRemove.TabIndex = 2
        Me.btnMinutesRemove.Tag = ""
        Me.btnMinutesRemove.Text = "Remove"
        '
        'grpMinutesDetails
        '
        Me.grpMinutesDetails.Controls.Add(Me.txtMeetingCode)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl24)
        Me.grpMinutesDetails.Controls.Add(Me.cboMeetingMinutesCreatedBy)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl13)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingExpectedStart)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingActualStart)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingExpectedEnd)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingActualEnd)
        Me.grpMinutesDetails.Controls.Add(Me.txtMeetingActualLocation)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl7)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl10)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl9)
        Me.grpMinutesDetails.Controls.Add(Me.dtpMeetingDate)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl8)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl11)
        Me.grpMinutesDetails.Controls.Add(Me.lblControl12)
        Me.grpMinutesDetails.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpMinutesDetails.Location = New System.Drawing.Point(8, 258)
        Me.grpMinutesDetails.Name = "grpMinutesDetails"
        Me.grpMinutesDetails.Size = New System.Drawing.Size(680, 109)
        Me.grpMinutesDetails.TabIndex = 2
        Me.grpMinutesDetails.TabStop = False
        Me.grpMinutesDetails.Text = "Selected Minutes"
        '
        'txtMeetingCode
        '
        Me.txtMeetingCode.Location = New System.Drawing.Point(96, 16)
        Me.txtMeetingCode.MaxLength = 20
        Me.txtMeetingCode.Name = "txtMeetingCode"
        Me.txtMeetingCode.Size = New System.Drawing.Size(72, 20)
        Me.txtMeetingCode.TabIndex = 0
        Me.txtMeetingCode.Text = ""
        Me.txtMeetingCode.WordWrap = False
        '
        'lblControl24
        '
        Me.lblControl24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl24.Location = New System.Drawing.Point(16, 16)
        Me.lblControl24.Name = "lblControl24"
        Me.lblControl24.Size = New System.Drawing.Size(72, 15)
        Me.lblControl24.TabIndex = 63
        Me.lblControl24.Text = "Reference"
        '
        'cboMeetingMinutesCreatedBy
        '
        Me.cboMeetingMinutesCreatedBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMeetingMinutesCreatedBy.ItemHeight = 13
        Me.cboMeetingMinutesCreatedBy.Location = New System.Drawing.Point(96, 80)
        Me.cboMeetingMinutesCreatedBy.Name = "cboMeetingMinutesCreatedBy"
        Me.cboMeetingMinutesCreatedBy.Size = New System.Drawing.Size(160, 21)
        Me.cboMeetingMinutesCreatedBy.TabIndex = 2
        '
        'lblControl13
        '
        Me.lblControl13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl13.Location = New System.Drawing.Point(16, 80)
        Me.lblControl13.Name = "lblControl13"
        Me.lblControl13.Size = New System.Drawing.Size(80, 16)
        Me.lblControl13.TabIndex = 62
        Me.lblControl13.Text = "Created by"
        '
        'dtpMeetingExpectedStart
        '
        Me.dtpMeetingExpectedStart.CustomFormat = "HH':'mm"
        Me.dtpMeetingExpectedStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeetingExpectedStart.Location = New System.Drawing.Point(440, 48)
        Me.dtpMeetingExpectedStart.Name = "dtpMeetingExpectedStart"
        Me.dtpMeetingExpectedStart.ShowUpDown = True
        Me.dtpMeetingExpectedStart.Size = New System.Drawing.Size(56, 20)
        Me.dtpMeetingExpectedStart.TabIndex = 4
        '
        'dtpMeetingActualStart
        '
        Me.dtpMeetingActualStart.CustomFormat = "HH':'mm"
        Me.dtpMeetingActualStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeetingActualStart.Location = New System.Drawing.Point(592, 48)
        Me.dtpMeetingActualStart.Name = "dtpMeetingActualStart"
        Me.dtpMeetingActualStart.ShowCheckBox = True
        Me.dtpMeetingActualStart.ShowUpDown = True
        Me.dtpMeetingActualStart.Size = New System.Drawing.Size(72, 20)
        Me.dtpMeetingActualStart.TabIndex = 5
        '
        'dtpMeetingExpectedEnd
        '
        Me.dtpMeetingExpectedEnd.CustomFormat = "HH':'mm"
        Me.dtpMeetingExpectedEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeetingExpectedEnd.Location = New System.Drawing.Point(440, 80)
        Me.dtpMeetingExpectedEnd.Name = "dtpMeetingExpectedEnd"
        Me.dtpMeetingExpectedEnd.ShowUpDown = True
        Me.dtpMeetingExpectedEnd.Size = New System.Drawing.Size(56, 20)
        Me.dtpMeetingExpectedEnd.TabIndex = 6
        '
        'dtpMeetingActualEnd
        '
        Me.dtpMeetingActualEnd.CustomFormat = "HH':'mm"
        Me.dtpMeetingActualEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMeetingActualEnd.Location = New System.Drawing.Point(592, 80)
        Me.dtpMeetingActualEnd.Name = "dtpMeetingActualEnd"
        Me.dtpMeetingActualEnd.ShowCheckBox = True
        Me.dtpMeetingActualEnd.ShowUpDown = True
        Me.dtpMeetingActualEnd.Size = New System.Drawing.Size(72, 20)
        Me.dtpMeetingActualEnd.TabIndex = 7
        '
        'txtMeetingActualLocation
        '
        Me.txtMeetingActualLocation.Location = New System.Drawing.Point(96, 48)
        Me.txtMeetingActualLocation.MaxLength = 100
        Me.txtMeetingActualLocation.Name = "txtMeetingActualLocation"
        Me.txtMeetingActualLocation.Size = New System.Drawing.Size(232, 20)
        Me.txtMeetingActualLocation.TabIndex = 1
        Me.txtMeetingActualLocation.Text = ""
        Me.txtMeetingActualLocation.WordWrap = False
        '
        'lblControl7
        '
        Me.lblControl7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl7.Location = New System.Drawing.Point(16, 48)
        Me.lblControl7.Name = "lblControl7"
        Me.lblControl7.Size = New System.Drawing.Size(80, 24)
        Me.lblControl7.TabIndex = 27
        Me.lblControl7.Text = "Actual location"
        '
        'lblControl10
        '
        Me.lblControl10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl10.Location = New System.Drawing.Point(336, 80)
        Me.lblControl10.Name = "lblControl10"
        Me.lblControl10.Size = New System.Drawing.Size(112, 23)
        Me.lblControl10.TabIndex = 24
        Me.lblControl10.Text = "Expected end time"
        '
        'lblControl9
        '
        Me.lblControl9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl9.Location = New System.Drawing.Point(336, 48)
        Me.lblControl9.Name = "lblControl9"
        Me.lblControl9.Size = New System.Drawing.Size(104, 16)
        Me.lblControl9.TabIndex = 22
        Me.lblControl9.Text = "Expected start time"
        '
        'dtpMeetingDate
        '
        Me.dtpMeetingDate.Checked = False
        Me.dtpMeetingDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpMeetingDate.Location = New System.Drawing.Point(440, 16)
        Me.dtpMeetingDate.Name = "dtpMeetingDate"
        Me.dtpMeetingDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpMeetingDate.TabIndex = 3
        Me.dtpMeetingDate.Value = New Date(2006, 1, 18, 0, 0, 0, 0)
        '
        'lblControl8
        '
        Me.lblControl8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl8.Location = New System.Drawing.Point(336, 16)
        Me.lblControl8.Name = "lblControl8"
        Me.lblControl8.Size = New System.Drawing.Size(88, 16)
        Me.lblControl8.TabIndex = 42
        Me.lblControl8.Text = "Meeting date"
        '
        'lblControl11
        '
        Me.lblControl11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl11.Location = New System.Drawing.Point(504, 48)
        Me.lblControl11.Name = "lblControl11"
        Me.lblControl11.Size = New System.Drawing.Size(88, 23)
        Me.lblControl11.TabIndex = 34
        Me.lblControl11.Text = "Actual start time"
        '
        'lblControl12
        '
        Me.lblControl12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl12.Location = New System.Drawing.Point(504, 80)
        Me.lblControl12.Name = "lblControl12"
        Me.lblControl12.Size = New System.Drawing.Size(104, 23)
        Me.lblControl12.TabIndex = 36
        Me.lblControl12.Text = "Actual end time"
        '
        'grpMeetingAttendees
        '
        Me.grpMeetingAttendees.Controls.Add(Me.txtMeetingCost)
        Me.grpMeetingAttendees.Controls.Add(Me.lblControl27)
        Me.grpMeetingAttendees.Controls.Add(Me.dtgMeetingAttendees)
        Me.grpMeetingAttendees.Controls.Add(Me.btnMinutesAttendeesAdd)
        Me.grpMeetingAttendees.Controls.Add(Me.btnMinutesAttendeesRemove)
        Me.grpMeetingAttendees.Controls.Add(Me.cboMinutesAttendees)
        Me.grpMeetingAttendees.Controls.Add(Me.lblControl14)
        Me.grpMeetingAttendees.Controls.Add(Me.btnCheckOutlook)
        Me.grpMeetingAttendees.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpMeetingAttendees.Location = New System.Drawing.Point(8, 368)
        Me.grpMeetingAttendees.Name = "grpMeetingAttendees"
        Me.grpMeetingAttendees.Size = New System.Drawing.Size(680, 160)
        Me.grpMeetingAttendees.TabIndex = 3
        Me.grpMeetingAttendees.TabStop = False
        Me.grpMeetingAttendees.Text = "Selected Meeting Attendees"
        '
        'txtMeetingCost
        '
        Me.txtMeetingCost.Location = New System.Drawing.Point(204, 132)
        Me.txtMeetingCost.MaxLength = 20
        Me.txtMeetingCost.Name = "txtMeetingCost"
        Me.txtMeetingCost.ReadOnly = True
        Me.txtMeetingCost.Size = New System.Drawing.Size(72, 20)
        Me.txtMeetingCost.TabIndex = 5
        Me.txtMeetingCost.Text = ""
        Me.txtMeetingCost.WordWrap = False
        '
        'lblControl27
        '
        Me.lblControl27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl27.Location = New System.Drawing.Point(40, 132)
        Me.lblControl27.Name = "lblControl27"
        Me.lblControl27.Size = New System.Drawing.Size(168, 16)
        Me.lblControl27.TabIndex = 66
        Me.lblControl27.Text = "Estimated cost of this meeting"
        '
        'dtgMeetingAttendees
        '
        Me.dtgMeetingAttendees.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dtgMeetingAttendees.CaptionVisible = False
        Me.dtgMeetingAttendees.DataMember = ""
        Me.dtgMeetingAttendees.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dtgMeetingAttendees.Location = New System.Drawing.Point(204, 14)
        Me.dtgMeetingAttendees.Name = "dtgMeetingAttendees"
        Me.dtgMeetingAttendees.ParentRowsVisible = False
        Me.dtgMeetingAttendees.PreferredColumnWidth = 77
        Me.dtgMeetingAttendees.PreferredRowHeight = 64
        Me.dtgMeetingAttendees.RowHeaderWidth = 10
        Me.dtgMeetingAttendees.Size = New System.Drawing.Size(460, 108)
        Me.dtgMeetingAttendees.TabIndex = 4
        '
        'btnMinutesAttendeesAdd
        '
        Me.btnMinutesAttendeesAdd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMinutesAttendeesAdd.Location = New System.Drawing.Point(160, 56)
        Me.btnMinutesAttendeesAdd.Name = "btnMinutesAttendeesAdd"
        Me.btnMinutesAttendeesAdd.Size = New System.Drawing.Size(32, 22)
        Me.btnMinutesAttendeesAdd.TabIndex = 2
        Me.btnMinutesAttendeesAdd.TabStop = False
        Me.btnMinutesAttendeesAdd.Text = ">"
        '
        'btnMinutesAttendeesRemove
        '
        Me.btnMinutesAttendeesRemove.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnMinutesAttendeesRemove.Location = New System.Drawing.Point(160, 78)
        Me.btnMinutesAttendeesRemove.Name = "btnMinutesAttendeesRemove"
        Me.btnMinutesAttendeesRemove.Size = New System.Drawing.Size(32, 22)
        Me.btnMinutesAttendeesRemove.TabIndex = 3
        Me.btnMinutesAttendeesRemove.TabStop = False
        Me.btnMinutesAttendeesRemove.Text = "<"
        '
        'cboMinutesAttendees
        '
        Me.cboMinutesAttendees.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMinutesAttendees.ItemHeight = 13
        Me.cboMinutesAttendees.Location = New System.Drawing.Point(16, 32)
        Me.cboMinutesAttendees.Name = "cboMinutesAttendees"
        Me.cboMinutesAttendees.Size = New System.Drawing.Size(177, 21)
        Me.cboMinutesAttendees.TabIndex = 1
        '
        'lblControl14
        '
        Me.lblControl14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl14.Location = New System.Drawing.Point(14, 16)
        Me.lblControl14.Name = "lblControl14"
        Me.lblControl14.Size = New System.Drawing.Size(200, 16)
        Me.lblControl14.TabIndex = 64
        Me.lblControl14.Text = "Select person to add to attendees list"
        '
        'btnCheckOutlook
        '
        Me.btnCheckOutlook.ForeColor = System.Drawing.Color.Blue
        Me.btnCheckOutlook.Location = New System.Drawing.Point(504, 130)
        Me.btnCheckOutlook.Name = "btnCheckOutlook"
        Me.btnCheckOutlook.Size = New System.Drawing.Size(160, 23)
        Me.btnCheckOutlook.TabIndex = 6
        Me.btnCheckOutlook.Text = "Refresh from MS Outlook"
        '
        'grpMeetingSequenceDetails
        '
        Me.grpMeetingSequenceDetails.Controls.Add(Me.cboSequenceWeekDay)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblSequenceDay)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.cboSequenceDay)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSelectionId)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceId)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.cboSequenceFrequency)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceTitle)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl2)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceDefaultLocation)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl5)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceLevelName)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblLevelType)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl4)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.dtpSequenceInitialDate)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl3)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequencePurpose)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.lblControl1)
        Me.grpMeetingSequenceDetails.Controls.Add(Me.txtSequenceDateText)
        Me.grpMeetingSequenceDetails.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpMeetingSequenceDetails.Location = New System.Drawing.Point(8, 8)
        Me.grpMeetingSequenceDetails.Name = "grpMeetingSequenceDetails"
        Me.grpMeetingSequenceDetails.Size = New System.Drawing.Size(680, 142)
        Me.grpMeetingSequenceDetails.TabIndex = 0
        Me.grpMeetingSequenceDetails.TabStop = False
        Me.grpMeetingSequenceDetails.Text = "Meeting Details"
        '
        'cboSequenceWeekDay
        '
        Me.cboSequenceWeekDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSequenceWeekDay.ItemHeight = 13
        Me.cboSequenceWeekDay.Location = New System.Drawing.Point(440, 108)
        Me.cboSequenceWeekDay.Name = "cboSequenceWeekDay"
        Me.cboSequenceWeekDay.Size = New System.Drawing.Size(96, 21)
        Me.cboSequenceWeekDay.TabIndex = 6
        '
        'lblSequenceDay
        '
        Me.lblSequenceDay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSequenceDay.Location = New System.Drawing.Point(344, 108)
        Me.lblSequenceDay.Name = "lblSequenceDay"
        Me.lblSequenceDay.Size = New System.Drawing.Size(72, 16)
        Me.lblSequenceDay.TabIndex = 52
        Me.lblSequenceDay.Text = "Day"
        '
        'cboSequenceDay
        '
        Me.cboSequenceDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSequenceDay.ItemHeight = 13
        Me.cboSequenceDay.Location = New System.Drawing.Point(440, 108)
        Me.cboSequenceDay.Name = "cboSequenceDay"
        Me.cboSequenceDay.Size = New System.Drawing.Size(48, 21)
        Me.cboSequenceDay.TabIndex = 7
        '
        'txtSelectionId
        '
        Me.txtSelectionId.Location = New System.Drawing.Point(624, 80)
        Me.txtSelectionId.MaxLength = 100
        Me.txtSelectionId.Name = "txtSelectionId"
        Me.txtSelectionId.ReadOnly = True
        Me.txtSelectionId.Size = New System.Drawing.Size(16, 20)
        Me.txtSelectionId.TabIndex = 51
        Me.txtSelectionId.Text = ""
        Me.txtSelectionId.Visible = False
        Me.txtSelectionId.WordWrap = False
        '
        'txtSequenceId
        '
        Me.txtSequenceId.Location = New System.Drawing.Point(648, 80)
        Me.txtSequenceId.MaxLength = 100
        Me.txtSequenceId.Name = "txtSequenceId"
        Me.txtSequenceId.ReadOnly = True
        Me.txtSequenceId.Size = New System.Drawing.Size(16, 20)
        Me.txtSequenceId.TabIndex = 50
        Me.txtSequenceId.Text = ""
        Me.txtSequenceId.Visible = False
        Me.txtSequenceId.WordWrap = False
        '
        'cboSequenceFrequency
        '
        Me.cboSequenceFrequency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSequenceFrequency.ItemHeight = 13
        Me.cboSequenceFrequency.Location = New System.Drawing.Point(440, 76)
        Me.cboSequenceFrequency.Name = "cboSequenceFrequency"
        Me.cboSequenceFrequency.Size = New System.Drawing.Size(96, 21)
        Me.cboSequenceFrequency.TabIndex = 5
        '
        'txtSequenceTitle
        '
        Me.txtSequenceTitle.Location = New System.Drawing.Point(96, 46)
        Me.txtSequenceTitle.MaxLength = 100
        Me.txtSequenceTitle.Name = "txtSequenceTitle"
        Me.txtSequenceTitle.Size = New System.Drawing.Size(232, 20)
        Me.txtSequenceTitle.TabIndex = 1
        Me.txtSequenceTitle.Text = ""
        Me.txtSequenceTitle.WordWrap = False
        '
        'lblControl2
        '
        Me.lblControl2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl2.Location = New System.Drawing.Point(344, 76)
        Me.lblControl2.Name = "lblControl2"
        Me.lblControl2.Size = New System.Drawing.Size(104, 23)
        Me.lblControl2.TabIndex = 33
        Me.lblControl2.Text = "Frequency"
        '
        'txtSequenceDefaultLocation
        '
        Me.txtSequenceDefaultLocation.Location = New System.Drawing.Point(440, 16)
        Me.txtSequenceDefaultLocation.MaxLength = 100
        Me.txtSequenceDefaultLocation.Name = "txtSequenceDefaultLocation"
        Me.txtSequenceDefaultLocation.Size = New System.Drawing.Size(224, 20)
        Me.txtSequenceDefaultLocation.TabIndex = 3
        Me.txtSequenceDefaultLocation.Text = ""
        Me.txtSequenceDefaultLocation.WordWrap = False
        '
        'lblControl5
        '
        Me.lblControl5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl5.Location = New System.Drawing.Point(344, 16)
        Me.lblControl5.Name = "lblControl5"
        Me.lblControl5.Size = New System.Drawing.Size(96, 24)
        Me.lblControl5.TabIndex = 27
        Me.lblControl5.Text = "Default location"
        '
        'txtSequenceLevelName
        '
        Me.txtSequenceLevelName.Location = New System.Drawing.Point(96, 16)
        Me.txtSequenceLevelName.MaxLength = 100
        Me.txtSequenceLevelName.Name = "txtSequenceLevelName"
        Me.txtSequenceLevelName.ReadOnly = True
        Me.txtSequenceLevelName.Size = New System.Drawing.Size(232, 20)
        Me.txtSequenceLevelName.TabIndex = 0
        Me.txtSequenceLevelName.Text = ""
        Me.txtSequenceLevelName.WordWrap = False
        '
        'lblLevelType
        '
        Me.lblLevelType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLevelType.Location = New System.Drawing.Point(16, 16)
        Me.lblLevelType.Name = "lblLevelType"
        Me.lblLevelType.TabIndex = 17
        Me.lblLevelType.Text = "Programme"
        '
        'lblControl4
        '
        Me.lblControl4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl4.Location = New System.Drawing.Point(16, 46)
        Me.lblControl4.Name = "lblControl4"
        Me.lblControl4.Size = New System.Drawing.Size(96, 23)
        Me.lblControl4.TabIndex = 21
        Me.lblControl4.Text = "Meeting title"
        '
        'dtpSequenceInitialDate
        '
        Me.dtpSequenceInitialDate.Checked = False
        Me.dtpSequenceInitialDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpSequenceInitialDate.Location = New System.Drawing.Point(440, 46)
        Me.dtpSequenceInitialDate.Name = "dtpSequenceInitialDate"
        Me.dtpSequenceInitialDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpSequenceInitialDate.TabIndex = 4
        Me.dtpSequenceInitialDate.Value = New Date(2003, 9, 10, 0, 0, 0, 0)
        '
        'lblControl3
        '
        Me.lblControl3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl3.Location = New System.Drawing.Point(344, 46)
        Me.lblControl3.Name = "lblControl3"
        Me.lblControl3.Size = New System.Drawing.Size(88, 16)
        Me.lblControl3.TabIndex = 42
        Me.lblControl3.Text = "Initial date"
        '
        'txtSequencePurpose
        '
        Me.txtSequencePurpose.AcceptsReturn = True
        Me.txtSequencePurpose.Location = New System.Drawing.Point(96, 76)
        Me.txtSequencePurpose.MaxLength = 2000
        Me.txtSequencePurpose.Multiline = True
        Me.txtSequencePurpose.Name = "txtSequencePurpose"
        Me.txtSequencePurpose.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSequencePurpose.Size = New System.Drawing.Size(232, 59)
        Me.txtSequencePurpose.TabIndex = 2
        Me.txtSequencePurpose.Text = ""
        '
        'lblControl1
        '
        Me.lblControl1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl1.Location = New System.Drawing.Point(16, 76)
        Me.lblControl1.Name = "lblControl1"
        Me.lblControl1.Size = New System.Drawing.Size(96, 32)
        Me.lblControl1.TabIndex = 40
        Me.lblControl1.Text = "Purpose of meetings"
        '
        'txtSequenceDateText
        '
        Me.txtSequenceDateText.Location = New System.Drawing.Point(440, 108)
        Me.txtSequenceDateText.MaxLength = 100
        Me.txtSequenceDateText.Name = "txtSequenceDateText"
        Me.txtSequenceDateText.Size = New System.Drawing.Size(224, 20)
        Me.txtSequenceDateText.TabIndex = 53
        Me.txtSequenceDateText.Text = ""
        Me.txtSequenceDateText.Visible = False
        Me.txtSequenceDateText.WordWrap = False
        '
        'tbpActions
        '
        Me.tbpActions.Controls.Add(Me.btnDistributeMinutes)
        Me.tbpActions.Controls.Add(Me.btnGenerateMinutesDocument)
        Me.tbpActions.Controls.Add(Me.lvwActionsList)
        Me.tbpActions.Controls.Add(Me.grpActionDetails)
        Me.tbpActions.Controls.Add(Me.btnActionNew)
        Me.tbpActions.Controls.Add(Me.btnActionUpdate)
        Me.tbpActions.Controls.Add(Me.btnActionRemove)
        Me.tbpActions.Location = New System.Drawing.Point(4, 22)
        Me.tbpActions.Name = "tbpActions"
        Me.tbpActions.Size = New System.Drawing.Size(696, 536)
        Me.tbpActions.TabIndex = 1
        Me.tbpActions.Text = "Actions"
        Me.tbpActions.Visible = False
        '
        'lvwActionsList
        '
        Me.lvwActionsList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcActions1, Me.lvcActions2, Me.lvcActions2a, Me.lvcActions3, Me.lvcActions4, Me.lvcActions5, Me.lvcActions6, Me.lvcActions7})
        Me.lvwActionsList.FullRowSelect = True
        Me.lvwActionsList.GridLines = True
        Me.lvwActionsList.HideSelection = False
        Me.lvwActionsList.Location = New System.Drawing.Point(8, 12)
        Me.lvwActionsList.MultiSelect = False
        Me.lvwActionsList.Name = "lvwActionsList"
        Me.lvwActionsList.Size = New System.Drawing.Size(676, 188)
        Me.lvwActionsList.TabIndex = 0
        Me.lvwActionsList.Tag = "1"
        Me.lvwActionsList.View = System.Windows.Forms.View.Details
        '
        'lvcActions1
        '
        Me.lvcActions1.Text = "Ref."
        Me.lvcActions1.Width = 40
        '
        'lvcActions2
        '
        Me.lvcActions2.Text = "Action"
        Me.lvcActions2.Width = 248
        '
        'lvcActions2a
        '
        Me.lvcActions2a.Text = "Actionee"
        Me.lvcActions2a.Width = 80
        '
        'lvcActions3
        '
        Me.lvcActions3.Text = "Date Created"
        Me.lvcActions3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lvcActions3.Width = 75
        '
        'lvcActions4
        '
        Me.lvcActions4.Text = "Target Date"
        Me.lvcActions4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lvcActions4.Width = 75
        '
        'lvcActions5
        '
        Me.lvcActions5.Text = "Actual Date"
        Me.lvcActions5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lvcActions5.Width = 75
        '
        'lvcActions6
        '
        Me.lvcActions6.Text = "Status"
        '
        'lvcActions7
        '
        Me.lvcActions7.Text = ""
        Me.lvcActions7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvcActions7.Width = 0
        '
        'grpActionDetails
        '
        Me.grpActionDetails.Controls.Add(Me.txtActionMeetingCode)
        Me.grpActionDetails.Controls.Add(Me.lblControl26)
        Me.grpActionDetails.Controls.Add(Me.dtgActionUpdates)
        Me.grpActionDetails.Controls.Add(Me.btnAssignActionTask)
        Me.grpActionDetails.Controls.Add(Me.cboActionStatus)
        Me.grpActionDetails.Controls.Add(Me.lblControl22)
        Me.grpActionDetails.Controls.Add(Me.cboActionPriority)
        Me.grpActionDetails.Controls.Add(Me.cboActionOwner)
        Me.grpActionDetails.Controls.Add(Me.lblControl17)
        Me.grpActionDetails.Controls.Add(Me.dtpActionCompletion)
        Me.grpActionDetails.Controls.Add(Me.dtpActionTarget)
        Me.grpActionDetails.Controls.Add(Me.txtActionCode)
        Me.grpActionDetails.Controls.Add(Me.lblControl15)
        Me.grpActionDetails.Controls.Add(Me.lblControl16)
        Me.grpActionDetails.Controls.Add(Me.dtpActionCreated)
        Me.grpActionDetails.Controls.Add(Me.lblControl19)
        Me.grpActionDetails.Controls.Add(Me.lblControl20)
        Me.grpActionDetails.Controls.Add(Me.lblControl21)
        Me.grpActionDetails.Controls.Add(Me.txtActionDetails)
        Me.grpActionDetails.Controls.Add(Me.lblControl18)
        Me.grpActionDetails.Controls.Add(Me.lblControl23)
        Me.grpActionDetails.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpActionDetails.Location = New System.Drawing.Point(8, 208)
        Me.grpActionDetails.Name = "grpActionDetails"
        Me.grpActionDetails.Size = New System.Drawing.Size(680, 292)
        Me.grpActionDetails.TabIndex = 1
        Me.grpActionDetails.TabStop = False
        Me.grpActionDetails.Text = "Selected Action Details"
        '
        'txtActionMeetingCode
        '
        Me.txtActionMeetingCode.Location = New System.Drawing.Point(280, 16)
        Me.txtActionMeetingCode.MaxLength = 20
        Me.txtActionMeetingCode.Name = "txtActionMeetingCode"
        Me.txtActionMeetingCode.ReadOnly = True
        Me.txtActionMeetingCode.Size = New System.Drawing.Size(72, 20)
        Me.txtActionMeetingCode.TabIndex = 0
        Me.txtActionMeetingCode.Text = ""
        Me.txtActionMeetingCode.WordWrap = False
        '
        'lblControl26
        '
        Me.lblControl26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl26.Location = New System.Drawing.Point(200, 16)
        Me.lblControl26.Name = "lblControl26"
        Me.lblControl26.Size = New System.Drawing.Size(72, 15)
        Me.lblControl26.TabIndex = 70
        Me.lblControl26.Text = "Meeting Ref."
        '
        'dtgActionUpdates
        '
        Me.dtgActionUpdates.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dtgActionUpdates.CaptionVisible = False
        Me.dtgActionUpdates.DataMember = ""
        Me.dtgActionUpdates.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dtgActionUpdates.Location = New System.Drawing.Point(96, 176)
        Me.dtgActionUpdates.Name = "dtgActionUpdates"
        Me.dtgActionUpdates.ParentRowsVisible = False
        Me.dtgActionUpdates.PreferredColumnWidth = 77
        Me.dtgActionUpdates.PreferredRowHeight = 64
        Me.dtgActionUpdates.RowHeaderWidth = 10
        Me.dtgActionUpdates.Size = New System.Drawing.Size(560, 100)
        Me.dtgActionUpdates.TabIndex = 66
        '
        'btnAssignActionTask
        '
        Me.btnAssignActionTask.BackColor = System.Drawing.SystemColors.Control
        Me.btnAssignActionTask.ForeColor = System.Drawing.Color.Blue
        Me.btnAssignActionTask.Location = New System.Drawing.Point(264, 140)
        Me.btnAssignActionTask.Name = "btnAssignActionTask"
        Me.btnAssignActionTask.Size = New System.Drawing.Size(96, 22)
        Me.btnAssignActionTask.TabIndex = 63
        Me.btnAssignActionTask.Tag = ""
        Me.btnAssignActionTask.Text = "Assign To Tasks"
        '
        'cboActionStatus
        '
        Me.cboActionStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActionStatus.ItemHeight = 13
        Me.cboActionStatus.Location = New System.Drawing.Point(552, 140)
        Me.cboActionStatus.Name = "cboActionStatus"
        Me.cboActionStatus.Size = New System.Drawing.Size(104, 21)
        Me.cboActionStatus.TabIndex = 7
        '
        'lblControl22
        '
        Me.lblControl22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl22.Location = New System.Drawing.Point(448, 140)
        Me.lblControl22.Name = "lblControl22"
        Me.lblControl22.Size = New System.Drawing.Size(96, 16)
        Me.lblControl22.TabIndex = 62
        Me.lblControl22.Text = "Status"
        '
        'cboActionPriority
        '
        Me.cboActionPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActionPriority.ItemHeight = 13
        Me.cboActionPriority.Location = New System.Drawing.Point(552, 16)
        Me.cboActionPriority.Name = "cboActionPriority"
        Me.cboActionPriority.Size = New System.Drawing.Size(104, 21)
        Me.cboActionPriority.TabIndex = 3
        '
        'cboActionOwner
        '
        Me.cboActionOwner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboActionOwner.ItemHeight = 13
        Me.cboActionOwner.Location = New System.Drawing.Point(96, 140)
        Me.cboActionOwner.Name = "cboActionOwner"
        Me.cboActionOwner.Size = New System.Drawing.Size(160, 21)
        Me.cboActionOwner.TabIndex = 2
        '
        'lblControl17
        '
        Me.lblControl17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl17.Location = New System.Drawing.Point(16, 140)
        Me.lblControl17.Name = "lblControl17"
        Me.lblControl17.Size = New System.Drawing.Size(88, 16)
        Me.lblControl17.TabIndex = 60
        Me.lblControl17.Text = "Owner"
        '
        'dtpActionCompletion
        '
        Me.dtpActionCompletion.Checked = False
        Me.dtpActionCompletion.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpActionCompletion.Location = New System.Drawing.Point(552, 110)
        Me.dtpActionCompletion.Name = "dtpActionCompletion"
        Me.dtpActionCompletion.ShowCheckBox = True
        Me.dtpActionCompletion.Size = New System.Drawing.Size(104, 20)
        Me.dtpActionCompletion.TabIndex = 6
        Me.dtpActionCompletion.Value = New Date(2005, 12, 19, 0, 0, 0, 0)
        '
        'dtpActionTarget
        '
        Me.dtpActionTarget.Checked = False
        Me.dtpActionTarget.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpActionTarget.Location = New System.Drawing.Point(552, 79)
        Me.dtpActionTarget.Name = "dtpActionTarget"
        Me.dtpActionTarget.ShowCheckBox = True
        Me.dtpActionTarget.Size = New System.Drawing.Size(104, 20)
        Me.dtpActionTarget.TabIndex = 5
        Me.dtpActionTarget.Value = New Date(2003, 9, 10, 0, 0, 0, 0)
        '
        'txtActionCode
        '
        Me.txtActionCode.Location = New System.Drawing.Point(96, 16)
        Me.txtActionCode.MaxLength = 20
        Me.txtActionCode.Name = "txtActionCode"
        Me.txtActionCode.Size = New System.Drawing.Size(80, 20)
        Me.txtActionCode.TabIndex = 0
        Me.txtActionCode.Text = ""
        Me.txtActionCode.WordWrap = False
        '
        'lblControl15
        '
        Me.lblControl15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl15.Location = New System.Drawing.Point(16, 16)
        Me.lblControl15.Name = "lblControl15"
        Me.lblControl15.Size = New System.Drawing.Size(80, 15)
        Me.lblControl15.TabIndex = 52
        Me.lblControl15.Text = "Action Ref."
        '
        'lblControl16
        '
        Me.lblControl16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl16.Location = New System.Drawing.Point(16, 48)
        Me.lblControl16.Name = "lblControl16"
        Me.lblControl16.Size = New System.Drawing.Size(72, 16)
        Me.lblControl16.TabIndex = 51
        Me.lblControl16.Text = "Action"
        '
        'dtpActionCreated
        '
        Me.dtpActionCreated.Checked = False
        Me.dtpActionCreated.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpActionCreated.Location = New System.Drawing.Point(552, 48)
        Me.dtpActionCreated.Name = "dtpActionCreated"
        Me.dtpActionCreated.Size = New System.Drawing.Size(104, 20)
        Me.dtpActionCreated.TabIndex = 4
        Me.dtpActionCreated.Value = New Date(2003, 9, 10, 0, 0, 0, 0)
        '
        'lblControl19
        '
        Me.lblControl19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl19.Location = New System.Drawing.Point(448, 48)
        Me.lblControl19.Name = "lblControl19"
        Me.lblControl19.Size = New System.Drawing.Size(88, 16)
        Me.lblControl19.TabIndex = 56
        Me.lblControl19.Text = "Date created"
        '
        'lblControl20
        '
        Me.lblControl20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl20.Location = New System.Drawing.Point(448, 80)
        Me.lblControl20.Name = "lblControl20"
        Me.lblControl20.Size = New System.Drawing.Size(120, 23)
        Me.lblControl20.TabIndex = 53
        Me.lblControl20.Text = "Target completion"
        '
        'lblControl21
        '
        Me.lblControl21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl21.Location = New System.Drawing.Point(448, 112)
        Me.lblControl21.Name = "lblControl21"
        Me.lblControl21.Size = New System.Drawing.Size(96, 23)
        Me.lblControl21.TabIndex = 54
        Me.lblControl21.Text = "Actual completion"
        '
        'txtActionDetails
        '
        Me.txtActionDetails.AcceptsReturn = True
        Me.txtActionDetails.Location = New System.Drawing.Point(96, 47)
        Me.txtActionDetails.MaxLength = 2000
        Me.txtActionDetails.Multiline = True
        Me.txtActionDetails.Name = "txtActionDetails"
        Me.txtActionDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtActionDetails.Size = New System.Drawing.Size(336, 84)
        Me.txtActionDetails.TabIndex = 1
        Me.txtActionDetails.Text = ""
        '
        'lblControl18
        '
        Me.lblControl18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl18.Location = New System.Drawing.Point(448, 16)
        Me.lblControl18.Name = "lblControl18"
        Me.lblControl18.Size = New System.Drawing.Size(96, 16)
        Me.lblControl18.TabIndex = 55
        Me.lblControl18.Text = "Priority"
        '
        'lblControl23
        '
        Me.lblControl23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl23.Location = New System.Drawing.Point(15, 184)
        Me.lblControl23.Name = "lblControl23"
        Me.lblControl23.Size = New System.Drawing.Size(88, 24)
        Me.lblControl23.TabIndex = 67
        Me.lblControl23.Text = "Action updates"
        '
        'btnActionNew
        '
        Me.btnActionNew.BackColor = System.Drawing.SystemColors.Control
        Me.btnActionNew.ForeColor = System.Drawing.Color.Blue
        Me.btnActionNew.Location = New System.Drawing.Point(472, 504)
        Me.btnActionNew.Name = "btnActionNew"
        Me.btnActionNew.Size = New System.Drawing.Size(64, 23)
        Me.btnActionNew.TabIndex = 4
        Me.btnActionNew.Tag = ""
        Me.btnActionNew.Text = "New"
        '
        'btnActionUpdate
        '
        Me.btnActionUpdate.BackColor = System.Drawing.SystemColors.Control
        Me.btnActionUpdate.ForeColor = System.Drawing.Color.Blue
        Me.btnActionUpdate.Location = New System.Drawing.Point(544, 504)
        Me.btnActionUpdate.Name = "btnActionUpdate"
        Me.btnActionUpdate.Size = New System.Drawing.Size(64, 23)
        Me.btnActionUpdate.TabIndex = 5
        Me.btnActionUpdate.Tag = ""
        Me.btnActionUpdate.Text = "Update"
        '
        'btnActionRemove
        '
        Me.btnActionRemove.BackColor = System.Drawing.SystemColors.Control
        Me.btnActionRemove.ForeColor = System.Drawing.Color.Blue
        Me.btnActionRemove.Location = New System.Drawing.Point(616, 504)
        Me.btnActionRemove.Name = "btnActionRemove"
        Me.btnActionRemove.Size = New System.Drawing.Size(64, 23)
        Me.btnActionRemove.TabIndex = 6
        Me.btnActionRemove.Tag = ""
        Me.btnActionRemove.Text = "Remove"
        '
        'tbpNotes
        '
        Me.tbpNotes.Controls.Add(Me.grpSequenceNotes)
        Me.tbpNotes.Location = New System.Drawing.Point(4, 22)
        Me.tbpNotes.Name = "tbpNotes"
        Me.tbpNotes.Size = New System.Drawing.Size(696, 536)
        Me.tbpNotes.TabIndex = 2
        Me.tbpNotes.Text = "Notes"
        Me.tbpNotes.Visible = False
        '
        'grpSequenceNotes
        '
        Me.grpSequenceNotes.Controls.Add(Me.txtMeetingNotes)
        Me.grpSequenceNotes.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpSequenceNotes.Location = New System.Drawing.Point(8, 8)
        Me.grpSequenceNotes.Name = "grpSequenceNotes"
        Me.grpSequenceNotes.Size = New System.Drawing.Size(680, 492)
        Me.grpSequenceNotes.TabIndex = 0
        Me.grpSequenceNotes.TabStop = False
        Me.grpSequenceNotes.Text = "Notes"
        '
        'txtMeetingNotes
        '
        Me.txtMeetingNotes.AcceptsReturn = True
        Me.txtMeetingNotes.Enabled = False
        Me.txtMeetingNotes.Location = New System.Drawing.Point(16, 16)
        Me.txtMeetingNotes.MaxLength = 2000
        Me.txtMeetingNotes.Multiline = True
        Me.txtMeetingNotes.Name = "txtMeetingNotes"
        Me.txtMeetingNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMeetingNotes.Size = New System.Drawing.Size(648, 464)
        Me.txtMeetingNotes.TabIndex = 1
        Me.txtMeetingNotes.Text = ""
        '
        'tbpDocuments
        '
        Me.tbpDocuments.Controls.Add(Me.btnDocumentsUpdate)
        Me.tbpDocuments.Controls.Add(Me.btnDocumentsRemove)
        Me.tbpDocuments.Controls.Add(Me.btnDocumentsNew)
        Me.tbpDocuments.Controls.Add(Me.grpDocuments)
        Me.tbpDocuments.Controls.Add(Me.lvwDocuments)
        Me.tbpDocuments.Location = New System.Drawing.Point(4, 22)
        Me.tbpDocuments.Name = "tbpDocuments"
        Me.tbpDocuments.Size = New System.Drawing.Size(696, 536)
        Me.tbpDocuments.TabIndex = 3
        Me.tbpDocuments.Text = "Documents"
        Me.tbpDocuments.Visible = False
        '
        'btnDocumentsUpdate
        '
        Me.btnDocumentsUpdate.ForeColor = System.Drawing.Color.Blue
        Me.btnDocumentsUpdate.Location = New System.Drawing.Point(544, 504)
        Me.btnDocumentsUpdate.Name = "btnDocumentsUpdate"
        Me.btnDocumentsUpdate.Size = New System.Drawing.Size(64, 23)
        Me.btnDocumentsUpdate.TabIndex = 8
        Me.btnDocumentsUpdate.Text = "Update"
        '
        'btnDocumentsRemove
        '
        Me.btnDocumentsRemove.ForeColor = System.Drawing.Color.Blue
        Me.btnDocumentsRemove.Location = New System.Drawing.Point(616, 504)
        Me.btnDocumentsRemove.Name = "btnDocumentsRemove"
        Me.btnDocumentsRemove.Size = New System.Drawing.Size(64, 23)
        Me.btnDocumentsRemove.TabIndex = 9
        Me.btnDocumentsRemove.Text = "Remove"
        '
        'btnDocumentsNew
        '
        Me.btnDocumentsNew.ForeColor = System.Drawing.Color.Blue
        Me.btnDocumentsNew.Location = New System.Drawing.Point(472, 504)
        Me.btnDocumentsNew.Name = "btnDocumentsNew"
        Me.btnDocumentsNew.Size = New System.Drawing.Size(64, 23)
        Me.btnDocumentsNew.TabIndex = 7
        Me.btnDocumentsNew.Text = "New"
        '
        'grpDocuments
        '
        Me.grpDocuments.Controls.Add(Me.lblControl35)
        Me.grpDocuments.Controls.Add(Me.dtpDocumentDate)
        Me.grpDocuments.Controls.Add(Me.dtpDocumentDateAdded)
        Me.grpDocuments.Controls.Add(Me.txtDocumentVersion)
        Me.grpDocuments.Controls.Add(Me.lblControl36)
        Me.grpDocuments.Controls.Add(Me.lblControl34)
        Me.grpDocuments.Controls.Add(Me.cboDocumentAuthor)
        Me.grpDocuments.Controls.Add(Me.lblControl33)
        Me.grpDocuments.Controls.Add(Me.btnFindDocument)
        Me.grpDocuments.Controls.Add(Me.lblControl31)
        Me.grpDocuments.Controls.Add(Me.txtDocumentPath)
        Me.grpDocuments.Controls.Add(Me.txtDocumentName)
        Me.grpDocuments.Controls.Add(Me.txtDocumentDesc)
        Me.grpDocuments.Controls.Add(Me.lblControl32)
        Me.grpDocuments.Controls.Add(Me.lblControl30)
        Me.grpDocuments.Controls.Add(Me.txtDocumentId)
        Me.grpDocuments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDocuments.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.grpDocuments.Location = New System.Drawing.Point(16, 312)
        Me.grpDocuments.Name = "grpDocuments"
        Me.grpDocuments.Size = New System.Drawing.Size(672, 188)
        Me.grpDocuments.TabIndex = 6
        Me.grpDocuments.TabStop = False
        Me.grpDocuments.Text = "Document Details"
        '
        'lblControl35
        '
        Me.lblControl35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl35.Location = New System.Drawing.Point(16, 152)
        Me.lblControl35.Name = "lblControl35"
        Me.lblControl35.Size = New System.Drawing.Size(96, 16)
        Me.lblControl35.TabIndex = 41
        Me.lblControl35.Text = "Document date"
        '
        'dtpDocumentDate
        '
        Me.dtpDocumentDate.Checked = False
        Me.dtpDocumentDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpDocumentDate.Location = New System.Drawing.Point(112, 152)
        Me.dtpDocumentDate.Name = "dtpDocumentDate"
        Me.dtpDocumentDate.ShowCheckBox = True
        Me.dtpDocumentDate.Size = New System.Drawing.Size(96, 20)
        Me.dtpDocumentDate.TabIndex = 6
        Me.dtpDocumentDate.Value = New Date(2005, 1, 6, 0, 0, 0, 0)
        '
        'dtpDocumentDateAdded
        '
        Me.dtpDocumentDateAdded.Checked = False
        Me.dtpDocumentDateAdded.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpDocumentDateAdded.Location = New System.Drawing.Point(352, 152)
        Me.dtpDocumentDateAdded.Name = "dtpDocumentDateAdded"
        Me.dtpDocumentDateAdded.ShowCheckBox = True
        Me.dtpDocumentDateAdded.Size = New System.Drawing.Size(96, 20)
        Me.dtpDocumentDateAdded.TabIndex = 7
        Me.dtpDocumentDateAdded.Value = New Date(2005, 1, 6, 0, 0, 0, 0)
        '
        'txtDocumentVersion
        '
        Me.txtDocumentVersion.Location = New System.Drawing.Point(352, 120)
        Me.txtDocumentVersion.MaxLength = 20
        Me.txtDocumentVersion.Name = "txtDocumentVersion"
        Me.txtDocumentVersion.Size = New System.Drawing.Size(96, 20)
        Me.txtDocumentVersion.TabIndex = 5
        Me.txtDocumentVersion.Text = ""
        Me.txtDocumentVersion.WordWrap = False
        '
        'lblControl36
        '
        Me.lblControl36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl36.Location = New System.Drawing.Point(256, 152)
        Me.lblControl36.Name = "lblControl36"
        Me.lblControl36.Size = New System.Drawing.Size(96, 24)
        Me.lblControl36.TabIndex = 39
        Me.lblControl36.Text = "Date added to list"
        '
        'lblControl34
        '
        Me.lblControl34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl34.Location = New System.Drawing.Point(304, 120)
        Me.lblControl34.Name = "lblControl34"
        Me.lblControl34.Size = New System.Drawing.Size(80, 16)
        Me.lblControl34.TabIndex = 38
        Me.lblControl34.Text = "Version"
        '
        'cboDocumentAuthor
        '
        Me.cboDocumentAuthor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDocumentAuthor.ItemHeight = 13
        Me.cboDocumentAuthor.Location = New System.Drawing.Point(112, 120)
        Me.cboDocumentAuthor.Name = "cboDocumentAuthor"
        Me.cboDocumentAuthor.Size = New System.Drawing.Size(168, 21)
        Me.cboDocumentAuthor.TabIndex = 4
        '
        'lblControl33
        '
        Me.lblControl33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl33.Location = New System.Drawing.Point(16, 120)
        Me.lblControl33.Name = "lblControl33"
        Me.lblControl33.Size = New System.Drawing.Size(80, 16)
        Me.lblControl33.TabIndex = 36
        Me.lblControl33.Text = "Author"
        '
        'btnFindDocument
        '
        Me.btnFindDocument.ForeColor = System.Drawing.Color.Blue
        Me.btnFindDocument.Location = New System.Drawing.Point(472, 24)
        Me.btnFindDocument.Name = "btnFindDocument"
        Me.btnFindDocument.Size = New System.Drawing.Size(64, 23)
        Me.btnFindDocument.TabIndex = 1
        Me.btnFindDocument.Text = "Find"
        '
        'lblControl31
        '
        Me.lblControl31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl31.Location = New System.Drawing.Point(16, 56)
        Me.lblControl31.Name = "lblControl31"
        Me.lblControl31.Size = New System.Drawing.Size(96, 23)
        Me.lblControl31.TabIndex = 35
        Me.lblControl31.Text = "Document path"
        '
        'txtDocumentPath
        '
        Me.txtDocumentPath.Location = New System.Drawing.Point(112, 56)
        Me.txtDocumentPath.MaxLength = 1000
        Me.txtDocumentPath.Name = "txtDocumentPath"
        Me.txtDocumentPath.ReadOnly = True
        Me.txtDocumentPath.Size = New System.Drawing.Size(536, 20)
        Me.txtDocumentPath.TabIndex = 2
        Me.txtDocumentPath.Text = ""
        Me.txtDocumentPath.WordWrap = False
        '
        'txtDocumentName
        '
        Me.txtDocumentName.Location = New System.Drawing.Point(112, 24)
        Me.txtDocumentName.MaxLength = 400
        Me.txtDocumentName.Name = "txtDocumentName"
        Me.txtDocumentName.ReadOnly = True
        Me.txtDocumentName.Size = New System.Drawing.Size(336, 20)
        Me.txtDocumentName.TabIndex = 0
        Me.txtDocumentName.Text = ""
        Me.txtDocumentName.WordWrap = False
        '
        'txtDocumentDesc
        '
        Me.txtDocumentDesc.Location = New System.Drawing.Point(112, 88)
        Me.txtDocumentDesc.MaxLength = 200
        Me.txtDocumentDesc.Name = "txtDocumentDesc"
        Me.txtDocumentDesc.Size = New System.Drawing.Size(336, 20)
        Me.txtDocumentDesc.TabIndex = 3
        Me.txtDocumentDesc.Text = ""
        Me.txtDocumentDesc.WordWrap = False
        '
        'lblControl32
        '
        Me.lblControl32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl32.Location = New System.Drawing.Point(16, 88)
        Me.lblControl32.Name = "lblControl32"
        Me.lblControl32.Size = New System.Drawing.Size(80, 23)
        Me.lblControl32.TabIndex = 31
        Me.lblControl32.Text = "Description"
        '
        'lblControl30
        '
        Me.lblControl30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblControl30.Location = New System.Drawing.Point(16, 24)
        Me.lblControl30.Name = "lblControl30"
        Me.lblControl30.Size = New System.Drawing.Size(96, 24)
        Me.lblControl30.TabIndex = 29
        Me.lblControl30.Text = "Document name"
        '
        'txtDocumentId
        '
        Me.txtDocumentId.Location = New System.Drawing.Point(600, 24)
        Me.txtDocumentId.MaxLength = 5
        Me.txtDocumentId.Name = "txtDocumentId"
        Me.txtDocumentId.ReadOnly = True
        Me.txtDocumentId.Size = New System.Drawing.Size(40, 20)
        Me.txtDocumentId.TabIndex = 0
        Me.txtDocumentId.TabStop = False
        Me.txtDocumentId.Text = ""
        Me.txtDocumentId.Visible = False
        Me.txtDocumentId.WordWrap = False
        '
        'lvwDocuments
        '
        Me.lvwDocuments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcProgDocs1, Me.lvcProgDocs2, Me.lvcProgDocs3, Me.lvcProgDocs4, Me.lvcProgDocs5, Me.lvcProgDocs6, Me.lvcProgDocs7, Me.lvcProgDocs8})
        Me.lvwDocuments.FullRowSelect = True
        Me.lvwDocuments.GridLines = True
        Me.lvwDocuments.HideSelection = False
        Me.lvwDocuments.Location = New System.Drawing.Point(16, 12)
        Me.lvwDocuments.MultiSelect = False
        Me.lvwDocuments.Name = "lvwDocuments"
        Me.lvwDocuments.Size = New System.Drawing.Size(664, 292)
        Me.lvwDocuments.TabIndex = 5
        Me.lvwDocuments.Tag = "1"
        Me.lvwDocuments.View = System.Windows.Forms.View.Details
        '
        'lvcProgDocs1
        '
        Me.lvcProgDocs1.Text = "Name"
        Me.lvcProgDocs1.Width = 200
        '
        'lvcProgDocs2
        '
        Me.lvcProgDocs2.Text = "Type"
        Me.lvcProgDocs2.Width = 100
        '
        'lvcProgDocs3
        '
        Me.lvcProgDocs3.Text = "Author"
        Me.lvcProgDocs3.Width = 110
        '
        'lvcProgDocs4
        '
        Me.lvcProgDocs4.Text = "Version"
        '
        'lvcProgDocs5
        '
        Me.lvcProgDocs5.Text = "Document Date"
        Me.lvcProgDocs5.Width = 95
        '
        'lvcProgDocs6
        '
        Me.lvcProgDocs6.Text = "Date Added"
        Me.lvcProgDocs6.Width = 95
        '
        'lvcProgDocs7
        '
        Me.lvcProgDocs7.Text = "Description"
        Me.lvcProgDocs7.Width = 200
        '
        'lvcProgDocs8
        '
        Me.lvcProgDocs8.Text = "Path"
        Me.lvcProgDocs8.Width = 200
        '
        'tabWelleRioTasks
        '
        Me.tabWelleRioTasks.Controls.Add(Me.tbpPortfolioTasks)
        Me.tabWelleRioTasks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabWelleRioTasks.HotTrack = True
        Me.tabWelleRioTasks.ItemSize = New System.Drawing.Size(82, 18)
        Me.tabWelleRioTasks.Location = New System.Drawing.Point(10, 30)
        Me.tabWelleRioTasks.Name = "tabWelleRioTasks"
        Me.tabWelleRioTasks.SelectedIndex = 0
        Me.tabWelleRioTasks.Size = New System.Drawing.Size(704, 562)
        Me.tabWelleRioTasks.TabIndex = 1
        '
        'tbpPortfolioTasks
        '
        Me.tbpPortfolioTasks.Controls.Add(Me.lvwTasks)
        Me.tbpPortfolioTasks.Location = New System.Drawing.Point(4, 22)
        Me.tbpPortfolioTasks.Name = "tbpPortfolioTasks"
        Me.tbpPortfolioTasks.Size = New System.Drawing.Size(696, 536)
        Me.tbpPortfolioTasks.TabIndex = 4
        Me.tbpPortfolioTasks.Text = "Tasks"
        '
        'lvwTasks
        '
        Me.lvwTasks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvcTasks1, Me.lvcTasks2, Me.lvcTasks3, Me.lvcTasks4, Me.lvcTasks5, Me.lvcTasks6, Me.lvcTasks7, Me.lvcTasks8})
        Me.lvwTasks.FullRowSelect = True
        Me.lvwTasks.GridLines = True
        Me.lvwTasks.HideSelection = False
        Me.lvwTasks.Location = New System.Drawing.Point(0, 0)
        Me.lvwTasks.MultiSelect = False
        Me.lvwTasks.Name = "lvwTasks"
        Me.lvwTasks.Size = New System.Drawing.Size(696, 536)
        Me.lvwTasks.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwTasks.TabIndex = 0
        Me.lvwTasks.Tag = "1"
        Me.lvwTasks.View = System.Windows.Forms.View.Details
        '
        'lvcTasks1
        '
        Me.lvcTasks1.Text = "Target Date"
        Me.lvcTasks1.Width = 85
        '
        'lvcTasks2
        '
        Me.lvcTasks2.Text = "Type"
        Me.lvcTasks2.Width = 100
        '
        'lvcTasks3
        '
        Me.lvcTasks3.Text = "Task Details"
        Me.lvcTasks3.Width = 390
        '
        'lvcTasks4
        '
        Me.lvcTasks4.Text = "Priority"
        Me.lvcTasks4.Width = 55
        '
        'lvcTasks5
        '
        Me.lvcTasks5.Text = "Status"
        '
        'lvcTasks6
        '
        Me.lvcTasks6.Text = "SequenceId"
        Me.lvcTasks6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvcTasks6.Width = 0
        '
        'lvcTasks7
        '
        Me.lvcTasks7.Text = "MeetingID"
        Me.lvcTasks7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvcTasks7.Width = 0
        '
        'lvcTasks8
        '
        Me.lvcTasks8.Text = "ActionId"
        Me.lvcTasks8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.lvcTasks8.Width = 0
        '
        'btnBack
        '
        Me.btnBack.BackColor = System.Drawing.SystemColors.Control
        Me.btnBack.ForeColor = System.Drawing.Color.Blue
        Me.btnBack.Location = New System.Drawing.Point(112, 604)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(80, 23)
        Me.btnBack.TabIndex = 4
        Me.btnBack.Tag = ""
        Me.btnBack.Text = "< Back"
        Me.btnBack.Visible = False
        '
        'lblCurrentTitle
        '
        Me.lblCurrentTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblCurrentTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(111, Byte), Integer), CType(CType(131, Byte), Integer), CType(CType(141, Byte), Integer))
        Me.lblCurrentTitle.Location = New System.Drawing.Point(8, 2)
        Me.lblCurrentTitle.Name = "lblCurrentTitle"
        Me.lblCurrentTitle.Size = New System.Drawing.Size(712, 24)
        Me.lblCurrentTitle.TabIndex = 21
        Me.lblCurrentTitle.Tag = "TITLE"
        Me.lblCurrentTitle.Text = "Minutes & Actions"
        Me.lblCurrentTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCurrentTitle.UseMnemonic = False
        '
        'btnStatus
        '
        Me.btnStatus.BackColor = System.Drawing.SystemColors.Control
        Me.btnStatus.ForeColor = System.Drawing.Color.Blue
        Me.btnStatus.Location = New System.Drawing.Point(560, 604)
        Me.btnStatus.Name = "btnStatus"
        Me.btnStatus.Size = New System.Drawing.Size(72, 23)
        Me.btnStatus.TabIndex = 7
        Me.btnStatus.Tag = ""
        Me.btnStatus.Text = "Close"
        Me.btnStatus.Visible = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.SystemColors.Control
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(640, 604)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(72, 23)
        Me.btnSave.TabIndex = 8
        Me.btnSave.Tag = ""
        Me.btnSave.Text = "Save"
        '
        'btnRemoveTask
        '
        Me.btnRemoveTask.ForeColor = System.Drawing.Color.Blue
        Me.btnRemoveTask.Location = New System.Drawing.Point(480, 604)
        Me.btnRemoveTask.Name = "btnRemoveTask"
        Me.btnRemoveTask.Size = New System.Drawing.Size(72, 23)
        Me.btnRemoveTask.TabIndex = 6
        Me.btnRemoveTask.Tag = ""
        Me.btnRemoveTask.Text = "Remove"
        Me.btnRemoveTask.Visible = False
        '
        'btnOpen
        '
        Me.btnOpen.BackColor = System.Drawing.SystemColors.Control
        Me.btnOpen.ForeColor = System.Drawing.Color.Blue
        Me.btnOpen.Location = New System.Drawing.Point(640, 604)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(72, 23)
        Me.btnOpen.TabIndex = 8
        Me.btnOpen.Tag = ""
        Me.btnOpen.Text = "View"
        Me.btnOpen.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1018, 715)
        Me.Controls.Add(Me.pnlWelleRio)
        Me.Controls.Add(Me.splMainRight)
        Me.Controls.Add(Me.pnlMainCentre)
        Me.Controls.Add(Me.tbrMain)
        Me.Controls.Add(Me.splMainLeft)
        Me.Controls.Add(Me.sbrMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1024, 740)
        Me.Menu = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(1024, 740)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lornero welleRio"
        CType(Me.sbrMainPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbrMainPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbrMainPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMainCentre.ResumeLayout(False)
        Me.grpTreeviewLogo.ResumeLayout(False)
        Me.grpTreeview.ResumeLayout(False)
        Me.pnlWelleRio.ResumeLayout(False)
        Me.tabMinutesActions.ResumeLayout(False)
        Me.tbpMinutes.ResumeLayout(False)
        Me.grpMinutesList.ResumeLayout(False)
        Me.grpMinutesDetails.ResumeLayout(False)
        Me.grpMeetingAttendees.ResumeLayout(False)
        CType(Me.dtgMeetingAttendees, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMeetingSequenceDetails.ResumeLayout(False)
        Me.tbpActions.ResumeLayout(False)
        Me.grpActionDetails.ResumeLayout(False)
        CType(Me.dtgActionUpdates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpNotes.ResumeLayout(False)
        Me.grpSequenceNotes.ResumeLayout(False)
        Me.tbpDocuments.ResumeLayout(False)
        Me.grpDocuments.ResumeLayout(False)
        Me.tabWelleRioTasks.ResumeLayout(False)
        Me.tbpPortfolioTasks.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
