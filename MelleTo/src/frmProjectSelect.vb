' Shows a dialog listing projects, or initiatives when Initiative is True, and records the one the
' user picks. Each constructor stores its settings and then fills the list through
' RetrieveProjects and PopulateProjectSearchList, which query prjProject, filter rows by search
' type, excluded id, disabled flag and CheckLevelAccess, and add one item per surviving row.
' OnLoad then moves the selection to DefaultProjectId, so callers must set that property before
' showing the form. OK or double-click copies the chosen item into ProjectId, ProjectName and
' ProjectCode and sets ChangeProject. When ProjectModuleCall is True, the choice is also written
' to the current-project values mstrProjectName, mstrProjectCode and mintCurrentProjectId.
Partial Public Class frmProjectSelect

    Private mbChangeProject As Boolean
    Private mbInitiative As Boolean = False
    ''' <summary>
    ''' Defaults to True, so a confirmed choice also updates the current-project values unless the
    ''' caller turns this off.
    ''' </summary>
    Private mbProjectModule As Boolean = True
    Private mintDefaultId As Integer = 0
    Private mintProjectId As Integer
    Private mstrProjName As String
    Private mstrProjCode As String
    ''' <summary>
    ''' Holds a project id kept out of the list; compared as a string with each row's prjProjectId.
    ''' </summary>
    Private mstrFilterSelection As String = ""
    ''' <summary>
    ''' "Project" hides sub-projects, "SubProject" hides the other rows, and any other value,
    ''' including the default "", hides neither.
    ''' </summary>
    Private mstrSearchType As String = ""

    ''' <summary>
    ''' Leaves the search type and filter empty, so only disabled rows and access checks remove
    ''' projects.
    ''' </summary>
    Public Sub New(ByVal bInitiative As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Initiative = bInitiative
        RetrieveProjects()
    End Sub
    Public Sub New(ByVal bInitiative As Boolean, ByVal SearchType As String, Optional ByVal FilterSelection As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Initiative = bInitiative
        ' Both fields must be set before RetrieveProjects, because the row filter reads them while
        ' the list is being filled.
        mstrFilterSelection = FilterSelection
        mstrSearchType = SearchType

        RetrieveProjects()
    End Sub

    Public Property ProjectId() As Integer
        Get
            Return mintProjectId
        End Get
        Set(ByVal Value As Integer)
            mintProjectId = Value
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            Return mstrProjName
        End Get
        Set(ByVal Value As String)
            mstrProjName = Value
        End Set
    End Property

    Public Property ProjectCode() As String
        Get
            Return mstrProjCode
        End Get
        Set(ByVal Value As String)
            mstrProjCode = Value
        End Set
    End Property

    Public Property Initiative() As Boolean
        Get
            Return mbInitiative
        End Get
        Set(ByVal Value As Boolean)
            mbInitiative = Value
        End Set
    End Property

    Public Property ChangeProject() As Boolean
        Get
            Return mbChangeProject
        End Get
        Set(ByVal Value As Boolean)
            mbChangeProject = Value
        End Set
    End Property
    ''' <summary>
    ''' Set to False when the caller only wants the chosen values through this form's properties.
    ''' </summary>
    Public Property ProjectModuleCall() As Boolean
        Get
            Return mbProjectModule
        End Get
        Set(ByVal Value As Boolean)
            mbProjectModule = Value
        End Set
    End Property
    ''' <summary>
    ''' Only read by OnLoad, which runs after the constructor has filled the list, so setting it
    ''' before the form is shown is enough.
    ''' </summary>
    Public Property DefaultProjectId() As Integer
        Get
            Return mintDefaultId
        End Get
        Set(ByVal Value As Integer)
            mintDefaultId = Value
        End Set
    End Property

    Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim lvwItem As ListViewItem
        Dim intProjId As Integer = 0

        ' Closing without a selection leaves ChangeProject False, so callers can treat this like a
        ' cancel.
        If lvwProjectSelect.Items.Count = 0 Then
            Call Me.Close()
            Exit Sub
        End If

        If lvwProjectSelect.SelectedItems.Count = 0 Then
            Call Me.Close()
            Exit Sub
        End If

        lvwItem = lvwProjectSelect.SelectedItems(0)

        ' The Tag holds the id as a string; a numeric Tag such as "42" gives 42, and anything else
        ' gives 0.
        mintProjectId = IIf(IsNumeric(lvwItem.Tag), lvwItem.Tag, 0)
        mstrProjName = lvwItem.SubItems(1).Text
        mstrProjCode = lvwItem.Text

        If mbProjectModule = True Then
            mstrProjectName = mstrProjName
            mstrProjectCode = lvwItem.Text
            mintCurrentProjectId = mintProjectId
        End If

        ' Tells the caller that a selection was confirmed; only this handler and the double-click
        ' handler set it.
        ChangeProject = True

        Call Me.Close()

    End Sub
    Private Sub frmProjectSelectLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The current name and code are cleared only when no project is current, so an earlier
        ' valid selection survives a cancel.
        If mintCurrentProjectId = 0 Then
            mstrProjectName = ""
            mstrProjectCode = ""
        End If

        Call Me.Close()
    End Sub

    Private Function RetrieveProjects()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        If mbInitiative = True Then
            Me.Text = "Initiative Selection"
        End If


        ' The message appears only when the fill returns False, which happens on its error path;
        ' an empty but successful fill shows no message and just disables OK.
        If PopulateProjectSearchList(lvwProjectSelect, mbInitiative) = False Then
            If mbInitiative = True Then
                MsgBox("No initiatives were retrieved.", MsgBoxStyle.Information, "WelleRio")
            Else
                MsgBox("No Projects were retrieved.", MsgBoxStyle.Information, "WelleRio")
            End If

        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Function
  
    ''' <summary>
    ''' Repeats the OK logic so that double-clicking an item confirms it straight away.
    ''' </summary>
    Private Sub lvwProjectSelectDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwProjectSelect.DoubleClick
        Dim lvwItem As ListViewItem
        Dim intProjId As Integer = 0

        If lvwProjectSelect.Items.Count = 0 Then
            Call Me.Close()
            Exit Sub
        End If

        If lvwProjectSelect.SelectedItems.Count = 0 Then
            Call Me.Close()
            Exit Sub
        End If

        lvwItem = lvwProjectSelect.SelectedItems(0)

        mintProjectId = IIf(IsNumeric(lvwItem.Tag), lvwItem.Tag, 0)
        mstrProjName = lvwItem.SubItems(1).Text
        mstrProjCode = lvwItem.Text

        If mbProjectModule = True Then
            mstrProjectName = mstrProjName
            mstrProjectCode = lvwItem.Text
            mintCurrentProjectId = mintProjectId
        End If

        ChangeProject = True

        Call Me.Close()
    End Sub
    Private Sub lvwProjectSelectColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwProjectSelect.ColumnClick
        Call ColumnClick(lvwProjectSelect, e.Column, False, 0)
    End Sub
    Public Function PopulateProjectSearchList(ByVal lvwSelect As System.Windows.Forms.ListView, ByVal bInitiatives As Boolean, Optional ByVal strSQLWhereClause As String = "") As Boolean
        On Error GoTo ErrLabel
        Dim lvwItem As ListViewItem
        Dim rowPrj As DataRow
        Dim dsProject As New DataSet
        Dim strCode As String
        Dim strName As String
        Dim strParentID As String
        Dim strProjectId As String
        Dim bAddIt As Boolean
        Dim bLookUp As Boolean
        Dim strSQL As String
        If bInitiatives Then
            ' The filter is chosen only from bInitiatives and replaces any clause the caller
            ' passed; non-initiatives include rows whose flag is NULL.
            strSQLWhereClause = " WHERE prjProjectInitiative = 1"
        Else
            strSQLWhereClause = " WHERE prjProjectInitiative IS NULL OR prjProjectInitiative =0"
        End If
        strSQL = "SELECT prjProjectId, prjProjectCode, prjProjectName, prjProjectInitiative, prjProjectParentProgID, " & _
                  "prjProjectSubProject, prjProjectDisabled " & _
                  " FROM prjProject " & strSQLWhereClause
        strSQL = strSQL & " ORDER BY prjProjectCode"

        Call GetDataSet(dsProject, strSQL, SelectionType.None)

        If Not (dsProject Is Nothing) Then

            If dsProject.Tables.Count > 0 Then

                For Each rowPrj In dsProject.Tables(0).Rows
                    strProjectId = rowPrj("prjProjectId").ToString
                    strParentID = rowPrj("prjProjectParentProgID").ToString
                    ' Marks sub-project rows, where prjProjectSubProject reads "1", so the
                    ' search-type rules below can tell the two kinds apart.
                    bLookUp = IIf(rowPrj("prjProjectSubProject").ToString = "1", True, False)
                    bAddIt = False
                    ' Example: with search type "SubProject" and filter "7", a sub-project with id
                    ' 9 is kept, a sub-project with id 7 is dropped, and a non-sub-project with id
                    ' 9 is dropped.
                    If bLookUp Then
                        If mstrSearchType <> "Project" Then
                            If strProjectId <> mstrFilterSelection Then
                                bAddIt = True
                            End If
                        End If
                    Else
                        If mstrSearchType <> "SubProject" Then
                            If strProjectId <> mstrFilterSelection Then

                                bAddIt = True
                            End If
                        End If
                    End If
                    ' A disabled row is dropped even if it passed the rules above.
                    If rowPrj("prjProjectDisabled").ToString = "1" Then
                        bAddIt = False
                    End If
                    If bAddIt = True Then
                        ' Access is checked only for rows that are already accepted, with the
                        ' parent programme id passed so programme-level rights can grant access.
                        If CheckLevelAccess(strProjectId, strParentID) = True Then
                            strName = rowPrj("prjProjectName").ToString
                            strCode = rowPrj("prjProjectCode").ToString
                            With lvwSelect
                                lvwItem = Nothing
                                lvwItem = New ListViewItem(strCode)
                                ' Lets the subitem be styled on its own, apart from the item.
                                lvwItem.UseItemStyleForSubItems = False
                                ' The row id goes into the Tag as a string; the OK handlers and
                                ' OnLoad read it back from there.
                                lvwItem.Tag = strProjectId
                                lvwItem.SubItems.Add(strName)
                                .Items.Add(lvwItem)
                            End With
                        End If
                    End If
                Next
            End If
        End If

        ' Preselects the first row so that OK works without a click; an empty list disables OK
        ' instead.
        If lvwSelect.Items.Count > 0 Then
            lvwSelect.Items(0).Selected = True
            lvwSelect.Items(0).EnsureVisible()
            lvwSelect.Select()
        Else
            btnOK.Enabled = False
        End If

        dsProject.Dispose()
        dsProject = Nothing

        Return True
' Reached only through On Error, because the normal path returns True first; the error is passed
' to ExceptionHandler and False is returned.
ErrLabel:
        ExceptionHandler()
        Return False
    End Function
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Dim lvwItem As ListViewItem
        Dim intLoop As Integer = 0

        MyBase.OnLoad(e)

        ' Needs both a default id and at least one item; otherwise the selection made during the
        ' fill stays.
        If mintDefaultId <> 0 And lvwProjectSelect.Items.Count > 0 Then
            For Each lvwItem In lvwProjectSelect.Items
                ' Compares the string Tag with the integer id by converting between them, so "42"
                ' matches 42. If nothing matches, intLoop stays 0 and the first item is selected
                ' again.
                If lvwItem.Tag = mintDefaultId Then
                    intLoop = lvwItem.Index
                    Exit For
                End If

            Next
            lvwProjectSelect.Items(intLoop).Selected = True
            lvwProjectSelect.Items(intLoop).EnsureVisible()


        End If
    End Sub
    ''' <summary>
    ''' Grants access when restrictions are off. Otherwise, access comes from a match on the parent
    ''' programme in the user's programme list, or else a match on the project id in the user's
    ''' project list.
    ''' </summary>
    Private Function CheckLevelAccess(ByVal strProjectId As String, ByVal strParentProgID As String) As Boolean
        Dim bFlag As Boolean
        bFlag = False
        Dim intLoop As Integer
        Dim strStringCheck As String
        Dim strProjectsPieces As String
        If mbLevelRestrictions = False Then
            bFlag = True
        Else

            Dim strAllUserProgrammes As String
            strAllUserProgrammes = VelvidexUser.UserProgrammes

            Dim strAllUserProjects As String

            ' A parent id of "0" or "" skips the programme check, so such rows depend on the
            ' project list alone.
            If strParentProgID <> "0" And strParentProgID <> "" Then
                ' Each "*" piece of the list is an entry, and only its first "~" piece is
                ' compared; for example, parent "12" matches an entry whose first piece is "12".
                For intLoop = 1 To GetStringCount(strAllUserProgrammes, "*")
                    strProjectsPieces = GetStringPiece(strAllUserProgrammes, intLoop, "*")

                    If strProjectsPieces <> "" Then
                        strStringCheck = GetStringPiece(strProjectsPieces, 1, "~")
                        If strParentProgID = strStringCheck Then
                            bFlag = True
                            ' Returns straight away, because access through the programme makes
                            ' the project check unnecessary.
                            Return bFlag
                        End If
                    End If
                Next

            End If
            strAllUserProjects = VelvidexUser.UserProjects
            ' With an empty project list and no programme match, bFlag stays False and the row is
            ' hidden.
            If strAllUserProjects <> "" Then
                For intLoop = 1 To GetStringCount(strAllUserProjects, "*")
                    strProjectsPieces = GetStringPiece(strAllUserProjects, intLoop, "*")

                    If strProjectsPieces <> "" Then
                        strStringCheck = GetStringPiece(strProjectsPieces, 1, "~")

                        If strProjectId = strStringCheck Then
                            bFlag = True
                            Exit For
                        End If
                    End If
                Next

            End If
        End If
        Return bFlag

    End Function

End Class
