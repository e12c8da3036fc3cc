' Declares the designer half of a Windows Forms user control that holds a notes tab, a documents
' tab and action fields, as text boxes, date pickers, buttons, labels and a document list view.
' Its constructor builds these controls through InitializeComponent, and Dispose releases the
' designer's component container before the base control is disposed. Private fields keep the
' current sequence, meeting, selection, currency and path values and several modified flags.
' Public fields of types such as GetDataSet, ExecuteSqlString and SendEmail can be set from
' outside the control.
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MinITTabControl
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Each control field is WithEvents, so methods with Handles clauses can catch its events.
    ''' Friend lets other code in the same assembly reach the control.
    ''' </summary>
    Friend WithEvents txtActionCode As System.Windows.Forms.TextBox
    Friend WithEvents lblControl15 As System.Windows.Forms.Label
    Friend WithEvents lblControl16 As System.Windows.Forms.Label
    Friend WithEvents dtpActionCreated As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblControl19 As System.Windows.Forms.Label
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
    Friend WithEvents txtMeetingNotes As System.Windows.Forms.TextBox
    Friend WithEvents tbpDocuments As System.Windows.Forms.TabPage
    Friend WithEvents btnDocumentsUpdate As System.Windows.Forms.Button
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
    Friend WithEvents btnFindDocument As System.Windows.Forms.Button
    Friend WithEvents lblControl31 As System.Windows.Forms.Label
    Friend WithEvents txtDocumentPath As System.Windows.Forms.TextBox
    Friend WithEvents txtDocumentName As System.Windows.Forms.TextBox
    Friend WithEvents txtDocumentDesc As System.Windows.Forms.TextBox
    Friend WithEvents lblControl32 As System.Windows.Forms.Label
    Friend WithEvents lblControl30 As System.Windows.Forms.Label
    Friend WithEvents txtDocumentId As System.Windows.Forms.TextBox
    ''' <summary>
    ''' This list view shows documents, and the eight column headers below give it eight columns.
    ''' Adding a column means adding another header field of this kind.
    ''' </summary>
    Friend WithEvents lvwDocuments As System.Windows.Forms.ListView
    Friend WithEvents lvcProgDocs1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvcProgDocs8 As System.Windows.Forms.ColumnHeader

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because until then every one
    ''' of them is Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is True, the call came from Dispose, so managed components may be
        ' released. When it is False, the call came from finalization, and only the base cleanup
        ' runs.
        If disposing Then
            ' The container can be Nothing when no designer component needed one, and this check
            ' avoids a NullReferenceException in that case.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whatever the value of disposing, so the UserControl still frees its
        ' window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

    Private MeetingSequence As MeetingSequence
    ''' <summary>
    ''' Integer fields start at 0, string fields at Nothing and Boolean fields at False until code
    ''' assigns them.
    ''' </summary>
    Private mintCurrentSequenceId As Integer
    Private mintCurrentSelectionID As Integer
    Private mstrCurrentSelectionName As String

    Private mstrCurrentSelectionType As String
    Private mbMinutesModified As Boolean
    Private mbSequenceModified As Boolean
    Private mbActionsModified As Boolean
    Private mstrCurrencySymbol As String
    Private mintCurrentMeetingId As Integer
    Private mstrApplicationPath As String

    ''' <summary>
    ''' These public fields also start as Nothing. Code that calls through one of them before it has
    ''' been set throws a NullReferenceException, so the host should set each field before the
    ''' control needs it.
    ''' </summary>
    Public GET_READ_ONLY As GetReadOnly
    Public GET_REFERENCE_TEXT As GetReferenceText
    Public FORMAT_DATE As FormatDate
    Public FORMAT_SINGLE_LINE_DISPLAY As FormatSingleLineDisplay
    Public GET_PERSONNEL_COST As GetPersonnelCost
    Public GET_CURRENCY_SYMBOL As GetCurrencySymbol
    Public GET_PERSON_FROM_MAIL_ADDRESS As GetPersonFromMailAddress
    Public GET_DATA_SET As GetDataSet
    Public COLUMN_CLICK As ColumnClick
    Public GET_USER As GetUser
    Public EXECUTE_SQL_STRING As ExecuteSqlString
    Public GET_DOCUMENT_EXTENSION As GetDocumentExtension
    Public GET_STRING_PIECE As GetStringPiece
    Public SEND_EMAIL As SendEmail
    Public SET_MAIN_SAVE_STATE As SetMainSaveState
    Public GET_PERSONAL_REPORT_INITIALS As GetPersonReportInitials
    Public GET_EMAIL_ADDRESS As GetEmailAddress
    Public ADD_TREE_NODE As AddTreeNode
    Public FIND_TREE_NODE As FindTreeNode
    Public GET_ORGANISATION_CODE As GetOrganisationCode
    Public GET_PROGRAMME_CODE As GetProgrammeCode
    Public GET_PROJECT_CODE As GetProjectCode

    ''' <summary>
    ''' The field is named the same as its type, so the type is written with its full namespace. It
    ''' stays Nothing until a tree is assigned to it.
    ''' </summary>
    Public TreeView As System.Windows.Forms.TreeView

End Class
