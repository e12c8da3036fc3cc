' Shows a selectable list of programmes read from the prgProgramme table and hands the chosen one
' back to the caller. Both constructors fill the list at once, so filters must be passed to the
' constructor, while DefaultProgrammeId only has to be set before the form loads, because OnLoad
' uses it to preselect a row. Confirming through OK or a double-click copies the first selected
' row's code, name and id into the properties and sets ChangeProgramme. When ProgrammeModuleCall
' is left True, the selection is also written to the shared Velvidex programme fields.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class frmProgSelect
    Inherits System.Windows.Forms.Form

    Private mbChangeProgramme As Boolean
    ''' <summary>
    ''' Defaults to True, so unless the caller turns it off, any confirmed choice also overwrites
    ''' the Velvidex current programme name, code and id.
    ''' </summary>
    Private mbProgrammeModule As Boolean = True
    Private mintDefaultId As Integer
    Private mintProgId As Integer
    Private mstrProgName As String
    Private mstrProgCode As String
    ''' <summary>
    ''' Holds a programme id, as text, that is left out of the list. It is compared as a string with
    ''' the row's prgProgrammeId.
    ''' </summary>
    Private mstrFilterSelection As String = ""
    ''' <summary>
    ''' "Programme" leaves out sub-programme rows and "SubProgramme" leaves out the others. Any
    ''' other value, including the empty default, allows both kinds.
    ''' </summary>
    Private mstrSearchType As String = ""

    Public Sub New()

        MyBase.New()

        Call InitializeComponent()

        Call RetrieveProgrammes()

    End Sub

    ''' <summary>
    ''' FilterSelection and SearchType are stored before RetrieveProgrammes runs, because
    ''' PopulateSearchList reads them while it filters the rows.
    ''' </summary>
    Public Sub new(ByVal SearchType As String, Optional ByVal FilterSelection As String = "")
        MyBase.New()
        Call InitializeComponent()
        mstrFilterSelection = FilterSelection
        mstrSearchType = searchtype
        Call RetrieveProgrammes()
    End Sub

    Public Property ProgrammeId() As Integer
        Get
            ProgrammeId = mintProgId
        End Get
        Set(ByVal Value As Integer)
            mintProgId = Value
        End Set
    End Property

    Public Property ProgrammeName() As String
        Get
            ProgrammeName = mstrProgName
        End Get
        Set(ByVal Value As String)
            mstrProgName = Value
        End Set
    End Property

    Public Property ProgrammeCode() As String
        Get
            ProgrammeCode = mstrProgCode
        End Get
        Set(ByVal Value As String)
            mstrProgCode = Value
        End Set
    End Property

    Public Property ProgrammeModuleCall() As Boolean
        Get
            ProgrammeModuleCall = mbProgrammeModule
        End Get
        Set(ByVal Value As Boolean)
            mbProgrammeModule = Value
        End Set
    End Property

    Public Property DefaultProgrammeId() As Integer
        Get
            DefaultProgrammeId = mintDefaultId
        End Get
        Set(ByVal Value As Integer)
            mintDefaultId = Value
        End Set
    End Property

    Public Property ChangeProgramme() As Boolean
        Get
            ChangeProgramme = mbChangeProgramme
        End Get
        Set(ByVal Value As Boolean)
            mbChangeProgramme = Value
        End Set
    End Property

    Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim intCount As Integer = 0

        ' With no rows, or nothing selected, the form closes and leaves the properties and
        ' ChangeProgramme as they were, so the caller sees no change.
        If lvwProgSelect.Items.Count = 0 Then
            Me.Close()
            Exit Sub
        End If

        If lvwProgSelect.SelectedItems.Count = 0 Then
            Me.Close()
            Exit Sub
        End If

        With lvwProgSelect.SelectedItems.Item(0)
            mstrProgName = .SubItems.Item(1).Text
            mstrProgCode = .Text
            ' Tag holds the id string set in PopulateSearchList. A non-numeric tag gives an id of
            ' 0.
            mintProgId = IIf(IsNumeric(.Tag), .Tag, 0)
        End With

        If mbProgrammeModule Then
            Velvidex.mstrProgrammeName = mstrProgName
            Velvidex.mstrProgrammeCode = mstrProgCode
            Velvidex.mintCurrentProgId = mintProgId
        End If
        ' Callers can read ChangeProgramme after the form closes to tell a confirmed choice from a
        ' cancel.
        ChangeProgramme = True
        Me.Close()

    End Sub

    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' A cancel keeps the Velvidex fields unless no programme id is current. In that case the
        ' name and code are blanked so they can't describe a programme that was never chosen.
        If Velvidex.mintCurrentProgId = 0 Then
            Velvidex.mstrProgrammeName = ""
            Velvidex.mstrProgrammeCode = ""
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' PopulateSearchList returns False only through its error handler. An empty but successful
    ''' query still returns True, so no message appears and OK is simply disabled.
    ''' </summary>
    Private Function RetrieveProgrammes()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If PopulateSearchList(lvwProgSelect) = False Then
            MsgBox("No programmes were retrieved.", MsgBoxStyle.Information, "WelleRio")
        End If

        Cursor.Current = Cursors.Default

    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        MyBase.OnLoad(e)

        Dim itm As ListViewItem
        Dim intCount As Integer = 0

        ' Runs after the constructor has already filled the list. It therefore sees a
        ' DefaultProgrammeId set between construction and showing the form. For example, with a
        ' default of 12 and tags "3", "12", "20", the row at index 1 is selected. If no tag
        ' matches, intCount stays 0 and the first row is selected.
        If mintDefaultId <> 0 And lvwProgSelect.Items.Count > 0 Then

            For Each itm In lvwProgSelect.Items
                ' Tag is a string and mintDefaultId is an Integer. Option Strict Off lets this
                ' comparison compile and convert between them at run time.
                If itm.Tag = mintDefaultId Then
                    intCount = itm.Index
                    Exit For
                End If
            Next itm

            lvwProgSelect.Items(intCount).Selected = True
            lvwProgSelect.Items.Item(intCount).EnsureVisible()

        End If

    End Sub

    Private Sub lvwProgSelectDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwProgSelect.DoubleClick

        If lvwProgSelect.Items.Count = 0 Then
            Me.Close()
            Exit Sub
        End If

        ' Takes the first selected item without the empty-selection check that OK makes. The rest
        ' repeats btnOKClick's hand-back.
        With lvwProgSelect.SelectedItems.Item(0)
            mstrProgName = .SubItems.Item(1).Text
            mstrProgCode = .Text
            mintProgId = IIf(IsNumeric(.Tag), .Tag, 0)
        End With

        If mbProgrammeModule Then
            Velvidex.mstrProgrammeName = mstrProgName
            Velvidex.mstrProgrammeCode = mstrProgCode
            Velvidex.mintCurrentProgId = mintProgId
        End If
        ChangeProgramme = True
        Me.Close()

    End Sub

    Private Sub lvwProgSelectColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwProgSelect.ColumnClick
        ' Passes the clicked column's index and the list to the shared
        ' VelvidexUtilities.ColumnClick routine.
        VelvidexUtilities.ColumnClick(lvwProgSelect, e.Column, Nothing, Nothing)
    End Sub

    Public Function PopulateSearchList(ByVal lvwSelect As System.Windows.Forms.ListView, Optional ByVal strSQLWhereClause As String = "") As Boolean

        '----------------------------------------------------------------
        ' Procedure : PopulateSearchList
        ' Purpose   : Populates a form's listview with the required data
        ' Inputs    : lvwSelect, The listview in the form
        ' Returns   : Boolean, true/false indicating whether data has been retrieved or not
        '----------------------------------------------------------------

        On Error GoTo ErrorHandler

        Dim rsData As DataSet = New DataSet
        Dim itmSelect As System.Windows.Forms.ListViewItem
        Dim drData As DataRow

        Dim strProgId As String
        Dim strProgCode As String
        Dim strProgName As String
        Dim strSQLQuery As String
        Dim bOK As Boolean

        ' All programmes are fetched in code order. Filtering by search type, exclusion id,
        ' disabled flag and user access is then done row by row below.
        strSQLQuery = "SELECT prgProgrammeId, prgProgrammeCode, prgProgrammeName, prgProgSubProgramme, prgProgDisabled"
        strSQLQuery = strSQLQuery & " FROM prgProgramme "
        strSQLQuery = strSQLQuery & " ORDER BY prgProgrammeCode"

        VelvidexUtilities.GetDataSet(rsData, strSQLQuery, Velvidex.SelectionType.None)

        If Not rsData Is Nothing Then
            If rsData.Tables.Count > 0 Then
                For Each drData In rsData.Tables(0).Rows

                    strProgId = drData.Item("prgProgrammeId").ToString
                    bOK = False

                    ' A row counts as a sub-programme only when prgProgSubProgramme reads "1". For
                    ' example, with search type "Programme" and filter "12", a sub-programme row
                    ' is skipped, a non-sub row with id 12 is skipped, and a non-sub row with id 7
                    ' stays a candidate.
                    If IIf(drData.Item("prgProgSubProgramme").ToString = "1", True, False) Then
                        If mstrSearchType <> "Programme" Then
                            If strProgId <> mstrFilterSelection Then
                                bOK = True
                            End If
                        End If
                    Else
                        If mstrSearchType <> "SubProgramme" Then
                            If strProgId <> mstrFilterSelection Then
                                bOK = True
                            End If
                        End If
                    End If

                    ' A disabled flag of "1" drops the row whatever the earlier checks decided.
                    If drData("prgProgDisabled").ToString = "1" Then
                        bOK = False
                    End If

                    If bOK Then
                        If CheckLevelAccess(strProgId) Then
                            strProgName = drData.Item("prgProgrammeName").ToString
                            strProgCode = drData.Item("prgProgrammeCode").ToString

                            With lvwSelect
                                itmSelect = Nothing
                                itmSelect = New System.Windows.Forms.ListViewItem(strProgCode)
                                ' Each item shows the code in the first column and the name as a
                                ' sub-item. The id goes in Tag, which the OK, double-click and
                                ' OnLoad code read back.
                                itmSelect.UseItemStyleForSubItems = False
                                itmSelect.Tag = strProgId
                                itmSelect.SubItems.Add(strProgName)
                                .Items.Add(itmSelect)
                            End With
                        End If
                    End If

                Next drData
            End If
        End If

        ' The first row is selected and the list is focused, so OK works straight away. With no
        ' rows, OK is disabled and only Cancel remains.
        If lvwSelect.Items.Count > 0 Then
            lvwSelect.Items(0).Selected = True
            lvwSelect.Items(0).EnsureVisible()
            lvwSelect.Select()
        Else
            btnOK.Enabled = False
        End If

        rsData.Dispose()
        rsData = Nothing

        ' Return True comes before the ErrorHandler label, so normal flow never falls into the
        ' error handling.
        Return True

ErrorHandler:
        VelvidexUtilities.ExceptionHandler()
        Return False

    End Function

    ''' <summary>
    ''' When level restrictions are off, every programme passes. Otherwise the user's programme list
    ''' is walked as "*"-separated entries, and strProgId must equal the first "~" field of a
    ''' non-empty entry. An empty list denies access.
    ''' </summary>
    Private Function CheckLevelAccess(ByVal strProgId As String) As Boolean

        Dim bAccess As Boolean = False
        Dim lp As Integer
        Dim strProgrammes As String
        Dim strItemId As String
        Dim strProg As String

        If Velvidex.mbLevelRestrictions = False Then
            bAccess = True
        Else

            strProgrammes = Velvidex.VelvidexUser.UserProgrammes
            If strProgrammes <> "" Then

                For lp = 1 To VelvidexUtilities.GetStringCount(strProgrammes, "*")
                    strProg = VelvidexUtilities.GetStringPiece(strProgrammes, lp, "*")
                    If strProg <> "" Then
                        strItemId = VelvidexUtilities.GetStringPiece(strProg, 1, "~")
                        If strProgId = strItemId Then
                            bAccess = True
                            Exit For
                        End If
                    End If
                Next

            End If

        End If

        Return bAccess

    End Function
End Class
