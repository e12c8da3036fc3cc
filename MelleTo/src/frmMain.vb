' Declares the main window's controls as WithEvents fields, followed by the private fields that
' hold the form's working state. The controls include a menu bar, a toolbar, a status bar, a tree
' view, list views, data grids, tabbed detail panels and a tray icon, all from the classic Windows
' Forms set (MainMenu, ToolBar, StatusBar, DataGrid). The state fields are three modification
' flags, the current meeting and sequence ids, and the type, id and name of the current selection.
' Each of these fields starts at its type default: False, 0, Nothing or Point.Empty. Option Strict
' Off allows late binding and implicit narrowing conversions in this class, so a bad conversion
' fails at run time rather than at compile time.
Option Strict Off
Option Explicit On

Imports CalreTia.DBAccess.Connection
Imports CalreTia.DBAccess.SqlDistributionManager
Imports CalreTia.DBAccess.BulkInsert
Imports BINumerics
Imports Microsoft.Vbe.Interop
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Because these fields are WithEvents, any method with a Handles clause on a field is attached
    ''' to whatever object the field holds. Assigning a new control detaches those handlers from the
    ''' old object and attaches them to the new one. Assigning Nothing leaves the handlers
    ''' unattached.
    ''' </summary>
    Friend WithEvents mnuTreeviewDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainAudit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainAbout As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MainMenu shows only after it is assigned to the form's Menu property. The top-level
    ''' MenuItems it holds appear in the order of its MenuItems collection, not in the order of
    ''' these declarations.
    ''' </summary>
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuMainReportsMeetingTasks As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' StatusBarPanels appear only when ShowPanels is True. Otherwise the bar shows only its own
    ''' Text.
    ''' </summary>
    Friend WithEvents sbrMain As System.Windows.Forms.StatusBar
    Friend WithEvents btnDistributeMinutes As System.Windows.Forms.Button
    ''' <summary>
    ''' Panels are drawn in the order of the StatusBar's Panels collection, so the numbers in the
    ''' names do not decide their left-to-right position.
    ''' </summary>
    Friend WithEvents sbrMainPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbrMainPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbrMainPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mnuMainOpen As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MenuItem whose Text is a single hyphen is drawn as a separator line and cannot be clicked.
    ''' </summary>
    Friend WithEvents mnuMainSpr1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainTools As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A NotifyIcon appears in the notification area only while Visible is True and Icon is set. If
    ''' Visible is left True when the form closes, the icon can linger in the tray until the pointer
    ''' passes over it.
    ''' </summary>
    Friend WithEvents ntiNotifyIcon As System.Windows.Forms.NotifyIcon
    ''' <summary>
    ''' A Splitter resizes the control docked just before it in docking order. Changing the z-order
    ''' of the neighbouring panels changes which control it resizes.
    ''' </summary>
    Friend WithEvents splMainLeft As System.Windows.Forms.Splitter
    ''' <summary>
    ''' ToolBar buttons and TreeView nodes pick their pictures by index into an ImageList. Inserting
    ''' or reordering images shifts every icon that comes after the change.
    ''' </summary>
    Friend WithEvents imgListToolBar As System.Windows.Forms.ImageList
    Friend WithEvents imgListTreeviews As System.Windows.Forms.ImageList
    Friend WithEvents mnuMainReportsMeetingList1 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ToolBar raises a single ButtonClick event for all of its buttons. The button that was
    ''' pressed is identified by the event argument's Button, compared against fields such as this
    ''' one.
    ''' </summary>
    Friend WithEvents tbrMainTasks As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' A ContextMenu shows only when Show is called, when it is assigned to a control's ContextMenu
    ''' property, or when it is the DropDownMenu of a ToolBarButton whose Style is DropDownButton.
    ''' </summary>
    Friend WithEvents cmuToolbarNew As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuToolbarNewProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarNewProject As System.Windows.Forms.MenuItem
    Friend WithEvents tbrSpace4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmuToolbarOpen As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuToolbarOpenProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarOpenProject As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeviewMain As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuTreeviewNewProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewOpenProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewOpenProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainSpr2 As System.Windows.Forms.MenuItem
    Friend WithEvents lblControl27 As System.Windows.Forms.Label
    Friend WithEvents mnuMainReportsMeetingList2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainSpr3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewNewProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewNewInitiative As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewOpenInitiative As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarNewInitiative As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarOpenInitiative As System.Windows.Forms.MenuItem
    Friend WithEvents lblControl4 As System.Windows.Forms.Label
    Friend WithEvents mnuMainMaint As System.Windows.Forms.MenuItem
    Friend WithEvents lblControl5 As System.Windows.Forms.Label
    Friend WithEvents mnuToolbarNewOrganisation As System.Windows.Forms.MenuItem
    Friend WithEvents lblControl26 As System.Windows.Forms.Label
    Friend WithEvents mnuToolbarOpenOrganisation As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewMove As System.Windows.Forms.MenuItem
    Friend WithEvents lblControl1 As System.Windows.Forms.Label
    Friend WithEvents mnuTreeviewNewOrganisation As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents lblControl3 As System.Windows.Forms.Label
    Friend WithEvents mnuTreeviewRename As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainPersonnel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainTasks As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainTasksPersonnel As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' In Details view, a ListView places each SubItem under the column at the same position in its
    ''' Columns collection. The order of that collection, not the number in a header's field name,
    ''' decides which value appears under which heading.
    ''' </summary>
    Friend WithEvents lvcTasks5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuMainTasksManager As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewNewSubProgramme As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainReporting As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewOpenSubProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewOpenSubProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewNewSubProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarOpenSubProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarOpenSubProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarNewSubProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolbarNewSubProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewOpenNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewSeparator0 As System.Windows.Forms.MenuItem
    Friend WithEvents lvcTasks4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuTreeViewObjectives As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A NotifyIcon shows a ContextMenu on right-click only when the menu is assigned to the icon's
    ''' ContextMenu property.
    ''' </summary>
    Friend WithEvents cmuNotifyIcon As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuNotifyShow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainTasksAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewMinutes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeviewSeparator1a As System.Windows.Forms.MenuItem
    Friend WithEvents imgListLarge As System.Windows.Forms.ImageList
    Friend WithEvents mnuMainNewMinutes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainOpenMinutes As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' One ToolTip component can serve many controls. Each control gets its own text through
    ''' SetToolTip, keyed by the control.
    ''' </summary>
    Friend WithEvents ttpPortfolioProgramme As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' An ErrorProvider shows its icon beside a control only after SetError gives that control a
    ''' message. The icon stays until the message is replaced.
    ''' </summary>
    Friend WithEvents erpErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents tbrMain As System.Windows.Forms.ToolBar
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents tbrSpace As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrMainNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrSpace2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrMainOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tbrSpace5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrMainSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrMainPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrMainPreview As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrSpace3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrMainCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrMainCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents lvcTasks8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents tbrMainPaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrSpace6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrListviewDetails As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrGraphicDisplay As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrSpace7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents grpTreeviewLogo As System.Windows.Forms.GroupBox
    Friend WithEvents tbrMSProject As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbrSpace8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlMainCentre As System.Windows.Forms.Panel
    Friend WithEvents grpTreeview As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' TreeView.SelectedNode is Nothing when no node is selected. Reading its properties without a
    ''' check throws NullReferenceException.
    ''' </summary>
    Friend WithEvents tvwMainLeft As System.Windows.Forms.TreeView
    Friend WithEvents lblVelvidex As System.Windows.Forms.Label
    Friend WithEvents lvcTasks7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents splMainRight As System.Windows.Forms.Splitter
    Friend WithEvents btnSequenceSearch As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents pnlWelleRio As System.Windows.Forms.Panel
    Friend WithEvents tabMinutesActions As System.Windows.Forms.TabControl
    Friend WithEvents lblTreeviewHeader As System.Windows.Forms.Label
    Friend WithEvents tbpMinutes As System.Windows.Forms.TabPage
    Friend WithEvents grpMinutesList As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' SelectedItems can be empty, and SelectedItems(0) then throws ArgumentOutOfRangeException.
    ''' With MultiSelect on, more than one item can be selected at once.
    ''' </summary>
    Friend WithEvents lvwMinutesList As System.Windows.Forms.ListView
    Friend WithEvents btnMinutesNew As System.Windows.Forms.Button
    Friend WithEvents btnMinutesRemove As System.Windows.Forms.Button
    Friend WithEvents lvcTasks6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents grpMinutesDetails As System.Windows.Forms.GroupBox
    Friend WithEvents txtMeetingCode As System.Windows.Forms.TextBox
    Friend WithEvents lblControl24 As System.Windows.Forms.Label
    Friend WithEvents cboMeetingMinutesCreatedBy As System.Windows.Forms.ComboBox
    Friend WithEvents lblControl13 As System.Windows.Forms.Label
    ''' <summary>
    ''' A DateTimePicker's Value is always a DateTime, even when ShowCheckBox is on and the box is
    ''' cleared. An unset date shows up only through Checked, never as a missing Value.
    ''' </summary>
    Friend WithEvents dtpMeetingExpectedStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpMeetingActualStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblTreeviewHeader2 As System.Windows.Forms.Label
    Friend WithEvents dtpMeetingExpectedEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpMeetingActualEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtMeetingActualLocation As System.Windows.Forms.TextBox
    Friend WithEvents lblControl7 As System.Windows.Forms.Label
    Friend WithEvents lvcTasks3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblControl10 As System.Windows.Forms.Label
    Friend WithEvents lblControl9 As System.Windows.Forms.Label
    Friend WithEvents dtpMeetingDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblControl8 As System.Windows.Forms.Label
    Friend WithEvents lblControl11 As System.Windows.Forms.Label
    Friend WithEvents lblControl12 As System.Windows.Forms.Label
    Friend WithEvents grpMeetingAttendees As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The classic DataGrid shows whatever DataSource and DataMember point to. A cell edit may
    ''' still be pending in the grid until focus leaves the row or the edit is ended.
    ''' </summary>
    Friend WithEvents dtgMeetingAttendees As System.Windows.Forms.DataGrid
    Friend WithEvents btnMinutesAttendeesAdd As System.Windows.Forms.Button
    Friend WithEvents txtMeetingNotes As System.Windows.Forms.TextBox
    Friend WithEvents btnMinutesAttendeesRemove As System.Windows.Forms.Button
    Friend WithEvents cboMinutesAttendees As System.Windows.Forms.ComboBox
    Friend WithEvents lblControl14 As System.Windows.Forms.Label
    Friend WithEvents lvcTasks2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCheckOutlook As System.Windows.Forms.Button
    Friend WithEvents grpMeetingSequenceDetails As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' A ComboBox with nothing chosen has SelectedIndex -1 and SelectedItem Nothing. Code that
    ''' reads the choice has to allow for both.
    ''' </summary>
    Friend WithEvents cboSequenceWeekDay As System.Windows.Forms.ComboBox
    Friend WithEvents cboSequenceDay As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' TextBox.Text is always a String. With Option Strict Off, assigning it to an Integer converts
    ''' it implicitly, which throws InvalidCastException for blank or non-numeric text.
    ''' </summary>
    Friend WithEvents txtSelectionId As System.Windows.Forms.TextBox
    Friend WithEvents txtSequenceId As System.Windows.Forms.TextBox
    Friend WithEvents cboSequenceFrequency As System.Windows.Forms.ComboBox
    Friend WithEvents txtSequenceTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblControl2 As System.Windows.Forms.Label
    Friend WithEvents txtSequenceDateText As System.Windows.Forms.TextBox
    Friend WithEvents txtSequenceDefaultLocation As System.Windows.Forms.TextBox
    Friend WithEvents txtSequenceLevelName As System.Windows.Forms.TextBox
    Friend WithEvents lvcTasks1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblLevelType As System.Windows.Forms.Label
    Friend WithEvents dtpSequenceInitialDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtSequencePurpose As System.Windows.Forms.TextBox
    Friend WithEvents tbpActions As System.Windows.Forms.TabPage
    Friend WithEvents btnGenerateMinutesDocument As System.Windows.Forms.Button
    Friend WithEvents lvwActionsList As System.Windows.Forms.ListView
    Friend WithEvents grpActionDetails As System.Windows.Forms.GroupBox
    Friend WithEvents txtActionMeetingCode As System.Windows.Forms.TextBox
    ''' <summary>
    ''' This DataGrid follows the same DataSource and DataMember rules as the attendees grid. Rows
    ''' added in the grid exist only in the bound source until that source is written back.
    ''' </summary>
    Friend WithEvents dtgActionUpdates As System.Windows.Forms.DataGrid
    Friend WithEvents btnAssignActionTask As System.Windows.Forms.Button
    Friend WithEvents lblSequenceDay As System.Windows.Forms.Label
    Friend WithEvents cboActionStatus As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Like the other ListViews, this one can have an empty SelectedItems collection. Values stored
    ''' in an item's Tag come back as Object and need converting before use.
    ''' </summary>
    Friend WithEvents lvwTasks As System.Windows.Forms.ListView
    Friend WithEvents lblControl22 As System.Windows.Forms.Label
    Friend WithEvents cboActionPriority As System.Windows.Forms.ComboBox
    Friend WithEvents cboActionOwner As System.Windows.Forms.ComboBox
    Friend WithEvents lblControl17 As System.Windows.Forms.Label
    Friend WithEvents dtpActionCompletion As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpActionTarget As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtActionCode As System.Windows.Forms.TextBox
    Friend WithEvents lblControl15 As System.Windows.Forms.Label
    Friend WithEvents lblControl16 As System.Windows.Forms.Label
    Friend WithEvents dtpActionCreated As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblControl19 As System.Windows.Forms.Label
    Friend WithEvents mnuPrintTasks As System.Windows.Forms.MenuItem
    Friend WithEvents tbpPortfolioTasks As System.Windows.Forms.TabPage
    Friend WithEvents lblControl20 As System.Windows.Forms.Label
    Friend WithEvents lblControl21 As System.Windows.Forms.Label
    Friend WithEvents txtActionDetails As System.Windows.Forms.TextBox
    Friend WithEvents lblControl18 As System.Windows.Forms.Label
    Friend WithEvents lblControl23 As System.Windows.Forms.Label
    Friend WithEvents btnActionNew As System.Windows.Forms.Button
    Friend WithEvents btnActionUpdate As System.Windows.Forms.Button
    Friend WithEvents btnActionRemove As System.Windows.Forms.Button
    Friend WithEvents tbpNotes As System.Windows.Forms.TabPage
    Friend WithEvents grpSequenceNotes As System.Windows.Forms.GroupBox
    Friend WithEvents tbpDocuments As System.Windows.Forms.TabPage
    Friend WithEvents btnDocumentsUpdate As System.Windows.Forms.Button
    ''' <summary>
    ''' A TabControl's SelectedIndex is -1 only when it has no pages. Hiding a page requires
    ''' removing it from TabPages, because TabPage.Visible does not hide the tab.
    ''' </summary>
    Friend WithEvents tabWelleRioTasks As System.Windows.Forms.TabControl
    Friend WithEvents mnuTreeviewNewMeeting As System.Windows.Forms.MenuItem
    Friend WithEvents btnDocumentsRemove As System.Windows.Forms.Button
    Friend WithEvents btnDocumentsNew As System.Windows.Forms.Button
    Friend WithEvents grpDocuments As System.Windows.Forms.GroupBox
    Friend WithEvents lblControl35 As System.Windows.Forms.Label
    Friend WithEvents dtpDocumentDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDocumentDateAdded As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtDocumentVersion As System.Windows.Forms.TextBox
    Friend WithEvents lblControl36 As System.Windows.Forms.Label
    Friend WithEvents lblControl34 As System.Windows.Forms.Label
    Friend WithEvents cboDocumentAuthor As System.Windows.Forms.ComboBox
    Friend WithEvents lblControl33 As System.Windows.Forms.Label
    Friend WithEvents btnStatus As System.Windows.Forms.Button
    Friend WithEvents btnFindDocument As System.Windows.Forms.Button
    Friend WithEvents mnuTreeviewSeparator3 As System.Windows.Forms.MenuItem
    Friend WithEvents lblControl31 As System.Windows.Forms.Label
    Friend WithEvents txtDocumentPath As System.Windows.Forms.TextBox
    Friend WithEvents txtDocumentName As System.Windows.Forms.TextBox
    Friend WithEvents txtDocumentDesc As System.Windows.Forms.TextBox
    Friend WithEvents lblControl32 As System.Windows.Forms.Label
    Friend WithEvents lblControl30 As System.Windows.Forms.Label
    Friend WithEvents txtDocumentId As System.Windows.Forms.TextBox
    Friend WithEvents lvwDocuments As System.Windows.Forms.ListView
    Friend WithEvents lvcColumn1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcColumn2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents lvcColumn3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcColumn4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuMainUserMaint As System.Windows.Forms.MenuItem
    Friend WithEvents lvcActions1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcActions2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcActions2a As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcActions3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcActions4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcActions5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcActions6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcActions7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnRemoveTask As System.Windows.Forms.Button
    Friend WithEvents lvcProgDocs2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnPrintTasks As System.Windows.Forms.Button
    Friend WithEvents lvcProgDocs5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblCurrentTitle As System.Windows.Forms.Label
    Friend WithEvents mnuMainNewProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainNewSubProg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainNewProject As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A CheckBox's Checked is a Boolean. When ThreeState is on, CheckState can also be
    ''' Indeterminate, and Checked then reads True.
    ''' </summary>
    Friend WithEvents chkIncludeClosedTasks As System.Windows.Forms.CheckBox
    Friend WithEvents mnuMainNewSubProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainNewInitiative As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMainNewOrganisation As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Under Option Strict Off, implicitly converting this Text to a number uses the current
    ''' culture's decimal and group separators. The same text can therefore parse differently, or
    ''' fail, on machines with different regional settings.
    ''' </summary>
    Friend WithEvents txtMeetingCost As System.Windows.Forms.TextBox
#End Region

    ''' <summary>
    ''' The three flags start False and are independent. Setting one records a change only in its
    ''' own area: minutes, sequence or actions.
    ''' </summary>
    Private mbMinutesModified As Boolean
    Private mbSequenceModified As Boolean
    Private mbActionsModified As Boolean
    ''' <summary>
    ''' Both ids are Integer and start at 0 until assigned, so 0 is what any read sees before
    ''' assignment.
    ''' </summary>
    Private mintCurrentMeetingId As Integer
    Private mintCurrentSequenceId As Integer
    ''' <summary>
    ''' The selection type and name start as Nothing, not as a string value. Comparing them with =
    ''' treats Nothing as equal to an empty string, while calling a method on them throws
    ''' NullReferenceException.
    ''' </summary>
    Private mstrCurrentSelectionType As String
    ''' <summary>
    ''' The selection id starts at 0, in step with the other current-selection fields. The three are
    ''' separate fields, so nothing in the type keeps them consistent with each other.
    ''' </summary>
    Private mintCurrentSelectionID As Integer
    Private mstrCurrentSelectionName As String
    ''' <summary>
    ''' This field has the same name as its type. Inside this class the bare name MeetingSequence
    ''' means the field, so the type has to be written as CalreTia.MeetingSequence. The field
    ''' starts as Nothing.
    ''' </summary>
    Private MeetingSequence As CalreTia.MeetingSequence
    ''' <summary>
    ''' Point is a structure, so this field starts as Point.Empty, which is (0, 0). Copying it into
    ''' a local variable gives an independent value.
    ''' </summary>
    Private ptTreeview As System.Drawing.Point
End Class
