''' <summary>
''' Shows the organisation, programme and project hierarchy as a checkable tree and saves the
''' checked nodes as one user's access list. The constructor stores the user ID, builds the tree
''' from the orgOrganisation, prgProgramme and prjProject tables, and then ticks the nodes listed
''' for that user in mntUserAccess. Every node carries a tag made of a two-letter prefix (OR, PG, PJ
''' or PI) plus its record ID. FindTreeNode finds nodes by that tag and reports a match by selecting
''' the node, and both loading and ticking use that selected node. On OK the checked nodes are
''' walked into a DataTable of type and ID pairs and passed to UserLevels. Cancel closes the form
''' without writing anything.
''' </summary>
Public Class frmVelvidexUserAccess

    Public Sub New(ByVal UserID As Integer)
        MyBase.New()
        InitializeComponent()
        ' Must be set before PopulateData runs, because the access query in
        ' RetrieveCurrentAccessLevels filters mntUserAccess on this ID.
        mintUserID = UserID
        Call PopulateData()
    End Sub

#Region "Private Data"
    ''' <summary>
    ''' Stays True while the form loads. FindTreeNode also sets it True around its own selection
    ''' changes and then puts back the value it found, so nested calls keep the outer setting.
    ''' </summary>
    Private mbTreeviewCancelSelect As Boolean
    Private ptTreeview As Point
    ''' <summary>
    ''' The user whose access rows are read when the form opens and replaced on OK.
    ''' </summary>
    Private mintUserID As Integer
    ''' <summary>
    ''' Rows of access type and item ID, built again on each save. SaveUserAccessLevels and the
    ''' recursive AccessLevelNodeAdd share it because both append to the same table.
    ''' </summary>
    Private dtLevels As DataTable
    Private tnMainNode As TreeNode
    ''' <summary>
    ''' Top node of the tree. FindTreeNode always tests it first, it is always checked on load, and
    ''' the save always writes an ORG row with ID 1 for it.
    ''' </summary>
    Private tnRootNode As TreeNode
    ''' <summary>
    ''' Tag of the node most recently matched by FindTreeNode.
    ''' </summary>
    Private mstrCurrentTagID As String
#End Region

#Region " Populate Data & Form Functions "
    Private Sub PopulateData()

        ' Set True for the whole load and set back to False only after the user's ticks have been
        ' applied.
        mbTreeviewCancelSelect = True
        Call LoadTreeView()
        ' Must run after LoadTreeView, because ticks are applied by finding nodes that are already
        ' in the tree.
        Call SelectUserAccess()
        mbTreeviewCancelSelect = False

    End Sub
    ''' <summary>
    ''' The Boolean from RetrieveCurrentAccessLevels is dropped here. Failures are shown by its own
    ''' message box.
    ''' </summary>
    Private Function SelectUserAccess()

        Call RetrieveCurrentAccessLevels()

    End Function

#End Region

#Region " LoadTreeView "
    ''' <summary>
    ''' Builds the tree in stages: organisations, then programmes, then sub-programmes, then
    ''' projects, then sub-projects. Each stage runs after the one that creates its parents, so
    ''' parent lookups can succeed. Returns True when done. A failed GetDataSet exits with the
    ''' default False, and a runtime error goes to the handler.
    ''' </summary>
    Private Function LoadTreeView() As Boolean

        On Error GoTo LoadTreeView_Error

        Dim dsOrganisation As DataSet
        Dim dsProgramme As DataSet
        Dim dsProject As DataSet
        Dim sSQLString As String
        Dim tNode As System.Windows.Forms.TreeNode
        Dim dRow As DataRow
        Dim bFound As Boolean
        Dim sCode As String
        Dim sDesc As String
        Dim sID As String
        Dim sParentNode As String
        Dim strParentOrg As String
        Dim inIconNo As Integer
        Dim inSelectedIcon As Integer
        Dim intCounter As Integer
        Dim bParentfound As Boolean
        Dim bLoopDone As Boolean
        Dim bOrg As Boolean
        Dim bProg As Boolean
        Dim sParentProgramme As String
        Dim sParentOrg As String
        Dim bDisabled As Boolean
        Dim bInitiative As Boolean
        Dim bSubProgProg As Boolean
        Dim bSubProjProj As Boolean
        Dim sParentProject As String
        Dim sProgrammeID As String
        Dim sOrganisationID As String

        ' Starts from an empty tree, so calling this again does not duplicate nodes.
        tvwStructure.Nodes.Clear()

        dsOrganisation = New DataSet

        sSQLString = "SELECT orgOrganisationId, orgOrganisationName,orgOrganisationCode, " & _
                        "orgParentOrgId, orgDisabled " & _
                        " FROM orgOrganisation ORDER BY orgOrganisationName"        ' returns the result in asc order of the organisation name

        ' A failed query returns False with the tree still empty.
        If Not GetDataSet(dsOrganisation, sSQLString) Then
            Exit Function
        End If

        If Not dsOrganisation Is Nothing And dsOrganisation.Tables.Count > 0 Then
            ' Makes repeated passes over the name-sorted rows. Pass 1 only places the root. Each
            ' later pass attaches organisations whose parent node already exists. Example: root A,
            ' B under A, and C under B, with C sorting before B. Pass 2 skips C because B is not
            ' yet in the tree and adds B. Pass 3 adds C. Pass 4 adds nothing, which ends the loop.
            intCounter = 1
            Do While bLoopDone = False
                For Each dRow In dsOrganisation.Tables(0).Rows
                    sOrganisationID = dRow.Item("orgOrganisationId").ToString()
                    sDesc = dRow.Item("orgOrganisationName").ToString()
                    sCode = dRow.Item("orgOrganisationCode").ToString()
                    strParentOrg = dRow.Item("orgParentOrgID").ToString()
                    bDisabled = IIf(dRow.Item("orgDisabled").ToString() = "1", True, False)
                    Select Case intCounter
                        Case 1
                            ' bOrg allows only one root. Any later organisation whose parent is
                            ' "0" is looked up under "OR0" in later passes, is not found, and so
                            ' is left out.
                            If strParentOrg = "0" And bOrg = False Then
                                ' Top level organisation
                                tNode = New System.Windows.Forms.TreeNode(sDesc, 0, 1)
                                tNode.Tag = "OR" & sOrganisationID
                                tvwStructure.Nodes.Add(tNode)
                                tvwStructure.SelectedNode = tNode
                                tnRootNode = tNode
                                sParentOrg = sOrganisationID
                                bOrg = True
                                bParentfound = True
                            End If
                        Case Else
                            ' sParentOrg holds the root's ID at this point, so the root row is
                            ' skipped on every later pass.
                            If sOrganisationID <> sParentOrg Then
                                ' Find parent Org node in treeview
                                bFound = False
                                ' If the node was placed in an earlier pass, it is skipped so it
                                ' is not added twice.
                                Call FindTreeNode(tvwStructure, tnRootNode, "OR" & sOrganisationID, bFound)
                                If bFound = False Then
                                    bFound = False
                                    ' On a match, FindTreeNode selects the parent node, which is
                                    ' why the new node is added under SelectedNode.
                                    Call FindTreeNode(tvwStructure, tnRootNode, "OR" & strParentOrg, bFound)
                                    If bFound Then
                                        tNode = New System.Windows.Forms.TreeNode(sDesc, 0, 1)
                                        tNode.Tag = "OR" & sOrganisationID
                                        tvwStructure.SelectedNode.Nodes.Add(tNode)
                                        bParentfound = True
                                    End If
                                End If
                            End If
                    End Select
                Next
                intCounter = intCounter + 1
                ' The loop stops after 100 passes, or after the first pass that attaches nothing.
                If intCounter > 100 Then
                    bLoopDone = True
                End If
                If bParentfound = False Then
                    bLoopDone = True
                End If
                ' Cleared so the next pass reports only its own additions.
                bParentfound = False

            Loop
        End If

        ' If no organisation has parent "0", a placeholder root tagged "OR1" is created so
        ' programmes and projects still have a top node to hang from.
        If bOrg = False Then
            tNode = New System.Windows.Forms.TreeNode("Organisation Level 1", 0, 1)
            tNode.Tag = "OR1"
            tvwStructure.Nodes.Add(tNode)
            tvwStructure.SelectedNode = tNode
            tnRootNode = tNode
            sParentOrg = sOrganisationID
        End If

        dsProgramme = New DataSet
        sSQLString = "SELECT prgProgrammeId, prgProgrammeName,prgProgrammeCode, prgProgParentOrgId, prgProgParentProgID, prgProgSubProgramme, prgProgDisabled " & _
                        " FROM prgProgramme ORDER BY prgProgrammeName"

        If Not GetDataSet(dsProgramme, sSQLString) Then
            Exit Function
        End If

        If Not dsProgramme Is Nothing And dsProgramme.Tables.Count > 0 Then

            For Each dRow In dsProgramme.Tables(0).Rows
                sProgrammeID = dRow.Item("prgProgrammeId").ToString()
                sDesc = dRow.Item("prgProgrammeName").ToString()
                sCode = dRow.Item("prgProgrammeCode").ToString()
                sParentOrg = dRow.Item("prgProgParentOrgID").ToString()
                sParentProgramme = dRow.Item("prgProgParentProgID").ToString()
                bDisabled = IIf(dRow.Item("prgProgDisabled").ToString() = "1", True, False)
                bSubProgProg = IIf(dRow.Item("prgProgSubProgramme").ToString() = "1", True, False)

                ' A SubProgramme without a parent programme is treated as a highest level programme
                If bSubProgProg And (sParentProgramme = "0" Or sParentProgramme = "") Then
                    bSubProgProg = False
                End If

                ' When sub-programmes are switched off, every programme, including those marked as
                ' sub-programmes, is placed directly under its organisation.
                If mbSubProgProjects = False And bSubProgProg = True Then
                    bSubProgProg = False
                End If

                ' Disabled programmes are never added. As a result, their sub-programmes and
                ' projects also fail their parent lookup later and are left out.
                If bSubProgProg = False And bDisabled = False Then
                    ' A programme with a missing or "0" parent organisation is placed under the
                    ' node tagged OR1.
                    If sParentOrg = "" Or sParentOrg = "0" Then
                        sParentOrg = "1"
                    End If
                    sParentNode = "OR" & sParentOrg
                    bFound = False
                    Call FindTreeNode(tvwStructure, tnRootNode, sParentNode, bFound)
                    If bFound Then
                        tNode = New System.Windows.Forms.TreeNode(sDesc, 2, 3)
                        tNode.Tag = "PG" & sProgrammeID
                        tvwStructure.SelectedNode.Nodes.Add(tNode)
                    End If
                End If
            Next

            ' Load Subprogramme(phase) nodes after parent programmes have been loaded

            If mbSubProgProjects Then
                For Each dRow In dsProgramme.Tables(0).Rows
                    sProgrammeID = dRow.Item("prgProgrammeId").ToString()
                    sDesc = dRow.Item("prgProgrammeName").ToString()
                    sCode = dRow.Item("prgProgrammeCode").ToString()
                    sParentOrg = dRow.Item("prgProgParentOrgID").ToString()
                    sParentProgramme = dRow.Item("prgProgParentProgID").ToString()
                    bSubProgProg = IIf(dRow.Item("prgProgSubProgramme").ToString() = "1", True, False)
                    bDisabled = IIf(dRow.Item("prgProgDisabled").ToString() = "1", True, False)

                    ' Sub-programmes are added in this second pass so that their parent programme
                    ' is already in the tree. A sub-programme whose parent is itself a
                    ' sub-programme is only found if that parent comes earlier in name order.
                    If bSubProgProg And bDisabled = False Then
                        If sParentProgramme = "0" Or sParentProgramme = "" Then
                            ' Rows without a parent programme were already placed as top-level
                            ' programmes in the first pass.
                            GoTo ContinueProgLoopSubProgs
                        End If
                        sParentNode = "PG" & sParentProgramme
                        bFound = False
                        Call FindTreeNode(tvwStructure, tnRootNode, sParentNode, bFound)
                        If bFound Then
                            tNode = New System.Windows.Forms.TreeNode(sDesc, 2, 3)
                            tNode.Tag = "PG" & sProgrammeID
                            tvwStructure.SelectedNode.Nodes.Add(tNode)
                        End If
                    End If
ContinueProgLoopSubProgs:
                Next
            End If
        Else
            ' No Programmes(sub) in database
        End If

        dsProgramme.Dispose()
        dsProgramme = Nothing

        dsProject = New DataSet
        sSQLString = "SELECT prjProjectId, prjProjectName, prjProjectCode, prjProjectParentProgId, " &
                            "prjProjectParentOrgId, prjProjectParentProjectID, prjProjectSubProject, " &
                            "prjProjectDisabled, prjProjectInitiative" &
                            " FROM prjProject ORDER BY prjProjectName"

        If Not GetDataSet(dsProject, sSQLString) Then
            Exit Function
        End If

        If Not dsProject Is Nothing And dsProject.Tables.Count > 0 Then

            For Each dRow In dsProject.Tables(0).Rows
                sID = dRow.Item("prjProjectId").ToString()
                sDesc = dRow.Item("prjProjectName").ToString()
                sCode = dRow.Item("prjProjectCode").ToString()
                sParentOrg = dRow.Item("prjProjectParentOrgID").ToString()
                sParentProgramme = dRow.Item("prjProjectParentProgID").ToString()
                sParentProject = dRow.Item("prjProjectParentProjectID").ToString()
                bInitiative = IIf(dRow.Item("prjProjectInitiative").ToString() = "1", True, False)
                bDisabled = IIf(dRow.Item("prjProjectDisabled").ToString() = "1", True, False)
                bSubProjProj = IIf(dRow.Item("prjProjectSubProject").ToString() = "1", True, False)

                ' A SubProject without a parent project is treated as a highest level project
                If bSubProjProj And (sParentProject = "0" Or sParentProject = "") Then
                    bSubProjProj = False
                End If

                If mbSubProgProjects = False And bSubProjProj = True Then
                    bSubProjProj = False
                End If

                If bSubProjProj = False And bDisabled = False Then
                    ' Initiatives get the PI prefix and image indices 6 and 7. Other projects get
                    ' PJ and indices 4 and 5. RetrieveCurrentAccessLevels and the save depend on
                    ' these prefixes.
                    If bInitiative Then
                        sID = "PI" & sID
                        inIconNo = 6
                        inSelectedIcon = 7
                    Else
                        sID = "PJ" & sID
                        inIconNo = 4
                        inSelectedIcon = 5
                    End If
                    sParentNode = ""
                    ' The parent is chosen in order: programme, then organisation, then OR1.
                    ' Example: parent programme "0" and parent organisation "5" gives "OR5". An
                    ' empty parent programme with organisation "0" gives "OR0", which is changed
                    ' to "OR1".
                    If sParentProgramme <> "0" And sParentProgramme <> "" Then
                        sParentNode = "PG" & sParentProgramme
                    End If
                    If sParentNode = "" Then
                        If sParentOrg <> "" Then
                            sParentNode = "OR" & sParentOrg
                        End If
                    End If
                    If sParentNode = "" Or sParentNode = "OR0" Then
                        sParentNode = "OR1"
                    End If
                    bFound = False
                    Call FindTreeNode(tvwStructure, tnRootNode, sParentNode, bFound)
                    If bFound Then
                        tNode = New System.Windows.Forms.TreeNode(sDesc, inIconNo, inSelectedIcon)
                        tNode.Tag = sID
                        tvwStructure.SelectedNode.Nodes.Add(tNode)
                    End If
                End If
            Next


            ' Load Subproject, (sub)initiative nodes after parent projects have been loaded

            If mbSubProgProjects Then
                For Each dRow In dsProject.Tables(0).Rows
                    sID = dRow.Item("prjProjectId").ToString()
                    sDesc = dRow.Item("prjProjectName").ToString()
                    sCode = dRow.Item("prjProjectCode").ToString()
                    sParentProject = dRow.Item("prjProjectParentProjectID").ToString()
                    bSubProjProj = IIf(dRow.Item("prjProjectSubProject").ToString() = "1", True, False)
                    bDisabled = IIf(dRow.Item("prjProjectDisabled").ToString() = "1", True, False)
                    bInitiative = IIf(dRow.Item("prjProjectInitiative").ToString() = "1", True, False)

                    ' Sub-projects are added after all top-level projects exist. Their parent is
                    ' always looked up under a PJ tag.
                    If bSubProjProj And bDisabled = False Then
                        If sParentProject = "0" Or sParentProject = "" Then
                            GoTo ContinueProjectLoopSubProjs
                        End If
                        If bInitiative Then
                            sID = "PI" & sID
                            inIconNo = 6
                            inSelectedIcon = 7
                        Else
                            sID = "PJ" & sID
                            inIconNo = 4
                            inSelectedIcon = 5
                        End If
                        sParentNode = "PJ" & sParentProject
                        bFound = False
                        Call FindTreeNode(tvwStructure, tnRootNode, sParentNode, bFound)
                        If bFound Then
                            tNode = New System.Windows.Forms.TreeNode(sDesc, inIconNo, inSelectedIcon)
                            tNode.Tag = sID
                            tvwStructure.SelectedNode.Nodes.Add(tNode)
                        End If
                    End If ' sub projects?
ContinueProjectLoopSubProjs:
                Next
            End If      ' include subprogs/phases?
        Else
            ' No Projects(sub) in database
        End If       ' dataset for project exists

        dsProject.Dispose()
        dsProject = Nothing

        ' Collapses and then expands the first root node, and clears the selection left behind by
        ' the last FindTreeNode call.
        tvwStructure.Nodes(0).Collapse()
        tvwStructure.Nodes(0).Expand()
        tvwStructure.SelectedNode = Nothing

        dsOrganisation.Dispose()
        dsOrganisation = Nothing

        Return True

        ' ************************************************************
        ' ErrorHandler
        ' ************************************************************
LoadTreeView_Error:
        ' Any runtime error returns False and passes the error to ExceptionHandler. Nodes already
        ' added stay in the tree.
        LoadTreeView = False

        Call ExceptionHandler()

        Exit Function

    End Function
#End Region

#Region " Retrieve Current Access Levels "
    ''' <summary>
    ''' Ticks the nodes stored for the user. Each row type maps to a tag prefix: ORG to OR, PRG to
    ''' PG, PRJ to PJ and INI to PI. A row is skipped if its node is not in the tree (for example, a
    ''' disabled item) or if its type matches none of these. Returns False with a message if the
    ''' query or any step fails.
    ''' </summary>
    Public Function RetrieveCurrentAccessLevels() As Boolean

        On Error GoTo RetrieveCurrentAccessLevels_Error

        Dim sSQLString As String
        Dim dsLevels As DataSet = New DataSet
        Dim bNodeFound As Boolean
        Dim dRow As DataRow
        Dim sLevelID As String
        Dim sLevelAccess As String
        Dim sLevelTable As String
        Dim sLevelType As String
        Dim tNode As TreeNode
        Dim tNodeChild As TreeNode

        ' The root is always checked, matching the ORG 1 row that the save always writes.
        tnRootNode.Checked = True

        sSQLString = "SELECT * FROM mntUserAccess " & _
                            "WHERE mntUserID = " & mintUserID.ToString & _
                            " ORDER BY mntUserAccessType, mntUserAccessItemId"

        dsLevels = Nothing
        dsLevels = New DataSet

        ' If the query fails, the message is shown and False is returned. The root stays checked.
        If Not GetDataSet(dsLevels, sSQLString) Then
            MsgBox("Could not retrieve user access details.", MsgBoxStyle.Critical, mstrMessageCaption)
            Return False
        End If

        With dsLevels
            If .Tables.Count > 0 Then
                If .Tables(0).Rows.Count > 0 Then
                    For Each dRow In .Tables(0).Rows

                        sLevelType = dRow.Item("mntUserAccessType").ToString()
                        sLevelID = dRow.Item("mntUserAccessItemId").ToString()
                        sLevelAccess = dRow.Item("mntUserAccessLevel").ToString()
                        sLevelTable = dRow.Item("mntUserAccessItemTable").ToString()
                        ' Must be reset for each row, because FindTreeNode only ever sets it to
                        ' True.
                        bNodeFound = False
                        Select Case sLevelType
                            Case "ORG"
                                FindTreeNode(tvwStructure, tnRootNode, "OR" & sLevelID, bNodeFound)
                                If bNodeFound Then
                                    ' FindTreeNode left the matched node selected, so that node is
                                    ' the one ticked.
                                    tvwStructure.SelectedNode.Checked = True
                                End If
                            Case "PRG"
                                FindTreeNode(tvwStructure, tnRootNode, "PG" & sLevelID, bNodeFound)
                                If bNodeFound Then
                                    tvwStructure.SelectedNode.Checked = True
                                    For Each tNode In tvwStructure.SelectedNode.Nodes
                                        If Microsoft.VisualBasic.Left(CType(tNode.Tag, String), 2) = "PP" Then
                                            For Each tNodeChild In tNode.Nodes
                                                tNodeChild.Checked = True
                                                If Not tNode.Checked Then
                                                    tNode.Checked = True
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            Case "PRJ"
                                FindTreeNode(tvwStructure, tnRootNode, "PJ" & sLevelID, bNodeFound)
                                If bNodeFound Then
                                    tvwStructure.SelectedNode.Checked = True
                                End If
                            Case "INI"
                                FindTreeNode(tvwStructure, tnRootNode, "PI" & sLevelID, bNodeFound)
                                If bNodeFound Then
                                    tvwStructure.SelectedNode.Checked = True
                                End If
                        End Select
                    Next
                Else
                    ' No User Defaults Set
                End If
            End If
        End With

        ' The result is set before cleanup, so the dataset is disposed only on the success path.
        RetrieveCurrentAccessLevels = True

        dsLevels.Dispose()
        dsLevels = Nothing

        Exit Function
RetrieveCurrentAccessLevels_Error:
        RetrieveCurrentAccessLevels = False
        ' Errors raised in the loop also reach this handler, which leaves any ticks already
        ' applied in place.
        MsgBox("Could not retrieve user access details.", MsgBoxStyle.Critical, mstrMessageCaption)
        Call ExceptionHandler()
    End Function
#End Region

#Region " FindTreeNode Procedures "
    ''' <summary>
    ''' Searches depth-first from tnParentNode for a node whose Tag equals strNodeID. A match is
    ''' reported by setting bNodeFound, selecting the node in tvwSelected and storing its tag in
    ''' mstrCurrentTagID. This method never clears bNodeFound, so callers must reset it before each
    ''' search.
    ''' </summary>
    Public Sub FindTreeNode(ByVal tvwSelected As TreeView, ByVal tnParentNode As TreeNode, ByVal strNodeID As String, ByRef bNodeFound As Boolean)
        Dim tnChild As TreeNode
        Dim bCancel As Boolean

        ' Saves the caller's flag so it can be restored on both exit paths.
        bCancel = mbTreeviewCancelSelect
        mbTreeviewCancelSelect = True
        ' The root is tested on every call, at every level of recursion, so a search for the
        ' root's tag succeeds from any starting node.
        If strNodeID = tnRootNode.Tag Then
            bNodeFound = True
            tvwSelected.SelectedNode = tnRootNode
            tvwSelected.SelectedNode.EnsureVisible()
            mstrCurrentTagID = CType(tnRootNode.Tag, String)
            mbTreeviewCancelSelect = bCancel
            Exit Sub
        End If
        For Each tnChild In tnParentNode.Nodes
            ' A child's descendants are searched before the child's own tag is compared. A match
            ' found deep inside one child does not stop this loop, so later siblings are still
            ' searched. With unique tags, the selection stays on that match.
            Call FindTreeNode(tvwSelected, tnChild, strNodeID, bNodeFound)
            If tnChild.Tag = strNodeID Then
                bNodeFound = True
                tvwSelected.SelectedNode = tnChild
                tvwSelected.SelectedNode.EnsureVisible()
                mstrCurrentTagID = CType(tnChild.Tag, String)
                ' Only a match on a direct child ends the search at this level.
                Exit For
            End If
        Next
        ' Restores the caller's flag once this level has finished searching.
        mbTreeviewCancelSelect = bCancel
    End Sub
#End Region

#Region " Cancel/OK Clicks "
    ''' <summary>
    ''' Closes the form without writing anything, so the stored access rows stay as they were.
    ''' </summary>
    Private Sub btnCancelClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOKClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' The save runs first and shows its own failure messages. The form closes whether or not
        ' the save succeeded.
        Call SaveUserAccessLevels()

        Me.Close()

    End Sub
#End Region

#Region "Save Specific details"

    ''' <summary>
    ''' Builds dtLevels from the checked nodes and passes it, with the user ID, to
    ''' UserLevels.UpdateUserAccessLevels. A runtime error and a False result from the update both
    ''' show the same message. No result is returned to the caller.
    ''' </summary>
    Private Function SaveUserAccessLevels()
        ' Upon exit from ok, save access level details

        On Error GoTo OKProcedure_error

        Dim lvlObject As UserLevels
        Dim dRow As DataRow
        Dim sLevelType As String
        Dim sLevelID As String
        Dim tnChildNode As TreeNode

        lvlObject = New UserLevels(mbAccessDatabase, mstrConn)

        dtLevels = Nothing
        ' A new table is created on each save, so rows from an earlier save are not carried over.
        dtLevels = New DataTable
        With dtLevels
            .Columns.Add("mntUserAccessType", System.Type.GetType("System.String"))
            .Columns.Add("mntUserAccessItemId", System.Type.GetType("System.Int32"))
        End With

        ' Add Root Node Details
        dRow = dtLevels.NewRow
        ' The root row is always written as ORG 1, whatever the root's own tag, matching the root
        ' that is always checked on load.
        dRow.Item("mntUserAccessType") = "ORG"
        dRow.Item("mntUserAccessItemId") = "1"
        dtLevels.Rows.Add(dRow)

        ' Only checked direct children of the root are walked further. Checked nodes below an
        ' unchecked top-level child are never visited, so they are not saved.
        For Each tnChildNode In tnRootNode.Nodes
            If tnChildNode.Checked Then
                dRow = dtLevels.NewRow
                ' Splits the tag into prefix and ID. For example, "PG42" gives "PG", and Val turns
                ' "42" into 42.
                sLevelType = Microsoft.VisualBasic.Left(CType(tnChildNode.Tag, String), 2)
                sLevelID = Mid(CType(tnChildNode.Tag, String), 3)
                ' A tag with a prefix outside these four still adds a row, but its type column
                ' stays empty.
                Select Case sLevelType
                    Case "OR"
                        dRow.Item("mntUserAccessType") = "ORG"
                    Case "PG"
                        dRow.Item("mntUserAccessType") = "PRG"
                    Case "PJ"
                        dRow.Item("mntUserAccessType") = "PRJ"
                    Case "PI"
                        dRow.Item("mntUserAccessType") = "INI"
                End Select
                dRow.Item("mntUserAccessItemId") = Val(sLevelID)
                dtLevels.Rows.Add(dRow)
                ' Adds the checked nodes below this top-level node.
                Call AccessLevelNodeAdd(tnChildNode)
            End If
        Next

        If Not lvlObject.UpdateUserAccessLevels(mintUserID, dtLevels) Then
            MsgBox("Error occurred updating user access level details.", MsgBoxStyle.Critical, mstrMessageCaption)
        End If

        Exit Function
OKProcedure_error:
        MsgBox("Error occurred updating user access level details.", MsgBoxStyle.Critical, mstrMessageCaption)

    End Function

    ''' <summary>
    ''' Adds a row for every checked node below tnParentNode. Unlike the top level, children of an
    ''' unchecked node are still visited. A tag with any other prefix adds no row.
    ''' </summary>
    Private Function AccessLevelNodeAdd(ByVal tnParentNode As TreeNode)
        Dim dRow As DataRow
        Dim sLevelType As String
        Dim sLevelID As String
        Dim tnChildNode As TreeNode

        For Each tnChildNode In tnParentNode.Nodes
            If tnChildNode.Checked Then
                sLevelType = Microsoft.VisualBasic.Left(CType(tnChildNode.Tag, String), 2)
                sLevelID = Mid(CType(tnChildNode.Tag, String), 3)
                Select Case sLevelType
                    Case "OR"
                        dRow = dtLevels.NewRow
                        dRow.Item("mntUserAccessType") = "ORG"
                        dRow.Item("mntUserAccessItemId") = Val(sLevelID)
                        dtLevels.Rows.Add(dRow)
                    Case "PG"
                        dRow = dtLevels.NewRow
                        dRow.Item("mntUserAccessType") = "PRG"
                        dRow.Item("mntUserAccessItemId") = Val(sLevelID)
                        dtLevels.Rows.Add(dRow)
                    Case "PJ"
                        dRow = dtLevels.NewRow
                        dRow.Item("mntUserAccessType") = "PRJ"
                        dRow.Item("mntUserAccessItemId") = Val(sLevelID)
                        dtLevels.Rows.Add(dRow)
                    Case "PI"
                        dRow = dtLevels.NewRow
                        dRow.Item("mntUserAccessType") = "INI"
                        dRow.Item("mntUserAccessItemId") = Val(sLevelID)
                        dtLevels.Rows.Add(dRow)
                End Select
            End If
            ' Recurses for every child, so checked grandchildren are saved even when their parent
            ' is unchecked.
            Call AccessLevelNodeAdd(tnChildNode)
        Next
    End Function

#End Region

End Class
