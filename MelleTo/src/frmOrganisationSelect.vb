Imports CalreTia

''' <summary>
''' Dialog that lists the organisation levels the user may access as a tree. OK copies the selected
''' node's name and id into OrganisationName and OrganisationId and sets ChangeOrganisation, while
''' Cancel leaves all three as they were.
''' </summary>
Public Class frmOrganisationSelect

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The tree is built here, before the caller can set DefaultOrganisationId, so OnLoad picks
        ' the default node later.
        RetrieveOrganisations()
    End Sub

    Private mbChangeOrganisation As Boolean
    Private mbOrganisationModule As Boolean = True
    Private mintDefaultId As Integer
    Private mintOrganisationId As Integer
    Private mstrOrganisationName As String
    Private mstrOrganisationCode As String
    Private tnRoot As TreeNode

#Region " Properties "

    Public Property OrganisationId() As Integer
        Get
            OrganisationId = mintOrganisationId
        End Get
        Set(ByVal Value As Integer)
            mintOrganisationId = Value
        End Set
    End Property

    Public Property OrganisationName() As String
        Get
            OrganisationName = mstrOrganisationName
        End Get
        Set(ByVal Value As String)
            mstrOrganisationName = Value
        End Set
    End Property

    Public Property OrganisationCode() As String
        Get
            OrganisationCode = mstrOrganisationCode
        End Get
        Set(ByVal Value As String)
            mstrOrganisationCode = Value
        End Set
    End Property

    Public Property OrganisationModuleCall() As Boolean
        Get
            OrganisationModuleCall = mbOrganisationModule
        End Get
        Set(ByVal Value As Boolean)
            mbOrganisationModule = Value
        End Set
    End Property

    Public Property DefaultOrganisationId() As Integer
        Get
            DefaultOrganisationId = mintDefaultId
        End Get
        Set(ByVal Value As Integer)
            mintDefaultId = Value
        End Set
    End Property

    Public Property ChangeOrganisation() As Boolean
        Get
            ChangeOrganisation = mbChangeOrganisation
        End Get
        Set(ByVal Value As Boolean)
            mbChangeOrganisation = Value
        End Set
    End Property

#End Region

#Region " Button Click "

    Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        'load the value from the activenode selected in the treeview
        Dim nActiveNode As TreeNode
        Dim iItem As Integer = 0

        nActiveNode = tvwOrganisation.SelectedNode
        If nActiveNode Is Nothing Then Exit Sub

        'update the label with the correct description
        mstrOrganisationName = nActiveNode.Text
        ' Tags are "OR" followed by the id, so Mid from position 3 drops the prefix and Val gives
        ' the number, e.g. "OR42" gives 42.
        mintOrganisationId = Val(Mid(nActiveNode.Tag, 3))

        ' Only OK sets this, so a caller can tell OK from Cancel by reading it.
        ChangeOrganisation = True

        Me.Close()

    End Sub

    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        'Set the default selected node to the default.
        '1 is the default rootnode
        If Not tnRoot Is Nothing Then
            ' Both 0 and 1 select the root; any other id is searched for by its "OR" tag.
            If Me.DefaultOrganisationId <> 0 And Me.DefaultOrganisationId <> 1 Then
                SelectFormFindTreeNode(tvwOrganisation, tnRoot, "OR" & Me.DefaultOrganisationId.ToString, False)
            Else
                tvwOrganisation.SelectedNode = tnRoot
            End If
        End If

        MyBase.OnLoad(e)

    End Sub

#Region " Retrieve OrganisationAc Code "

    ''' <summary>
    ''' Builds the tree in passes over the same rows. Pass 1 adds the root, pass 2 adds the root's
    ''' children, and each later pass adds rows whose parent node is already in the tree. A row
    ''' whose parent is missing or hidden by access rules is never shown, and neither is anything
    ''' below it.
    ''' </summary>
    Private Function RetrieveOrganisations()

        Dim strOrganisationId As String
        Dim strOrganisationName As String
        Dim strOrganisationCode As String
        Dim strParentOrgId As String
        Dim dsOrganisation As DataSet
        Dim dtblOrganisation As DataTable
        Dim drOrganisation As DataRow
        Dim ndOrganisation As TreeNode
        Dim iGroupCount As Integer
        Dim bDisabled As Boolean
        Dim bExit As Boolean
        Dim bLevelExists As Boolean
        Dim btnRootFlag As Boolean
        Dim bNodeCreated As Boolean
        Dim strRootId As String
        Dim dhaDataHandler As DataHandler
        dhaDataHandler = New DataHandler(mbAccessDatabase, mstrConn)

        'Cursor to hourglass
        Cursor.Current = Cursors.WaitCursor

        'Retrieve data for organisations
        dsOrganisation = New DataSet()
        GetDataSet(dsOrganisation, "", SelectionType.Organisation)

        If Not dsOrganisation Is Nothing Then
            If dsOrganisation.Tables.Count > 0 Then
                iGroupCount = 1
                Do While Not bExit
                    'loop through the recordset and create all the branches
                    For Each drOrganisation In dsOrganisation.Tables(0).Rows
                        'add all the nodes to the tree
                        If mbXMLData Then
                            ' XML data is read by column position (id, name, code, parent,
                            ' disabled), so that column order must not change.
                            strOrganisationId = drOrganisation(0).ToString
                            strOrganisationName = drOrganisation(1).ToString
                            strOrganisationCode = drOrganisation(2).ToString
                            strParentOrgId = drOrganisation(3).ToString
                            bDisabled = IIf(drOrganisation(4).ToString = "1", True, False)
                        Else
                            strOrganisationId = drOrganisation("orgOrganisationId").ToString
                            strOrganisationName = drOrganisation("orgOrganisationName").ToString
                            strOrganisationCode = drOrganisation("orgOrganisationCode").ToString
                            strParentOrgId = drOrganisation("orgParentOrgId").ToString
                            bDisabled = IIf(drOrganisation("orgDisabled").ToString = "1", True, False)
                        End If

                        Select Case iGroupCount
                            Case 1
                                'Create Root Node
                                If strParentOrgId = "0" And btnRootFlag = False Then

                                    ndOrganisation = New TreeNode(strOrganisationName, 0, 1)
                                    ' This "OR" prefix must match the one used by the lookups and
                                    ' by Mid in the OK handler.
                                    ndOrganisation.Tag = "OR" & strOrganisationId
                                    tvwOrganisation.Nodes.Add(ndOrganisation)
                                    tvwOrganisation.SelectedNode = ndOrganisation
                                    tnRoot = ndOrganisation
                                    strRootId = strOrganisationId
                                    btnRootFlag = True
                                    bNodeCreated = True
                                End If

                            Case 2
                                'Create all second level entries
                                If CheckLevelAccess(strOrganisationId) = True Then

                                    If strParentOrgId = strRootId Then

                                        'add the node to the relevant node.
                                        ndOrganisation = New TreeNode(strOrganisationName, 0, 1)
                                        ndOrganisation.Tag = "OR" & strOrganisationId
                                        ' The selected node is still the root here, set when pass
                                        ' 1 created it.
                                        tvwOrganisation.SelectedNode.Nodes.Add(ndOrganisation)
                                        bNodeCreated = True
                                    End If
                                End If

                            Case Else

                                'Create all other nodes in the tree
                                If CheckLevelAccess(strOrganisationId) = True Then

                                    ' Rows under the root and the root itself were handled in
                                    ' passes 1 and 2.
                                    If Not strParentOrgId = strRootId And Not strOrganisationId = strRootId Then
                                        'add the node to the tree
                                        'does parent node exist
                                        bLevelExists = False
                                        ' Every pass rescans all rows, so a node already added
                                        ' must be skipped to avoid duplicates. bLevelExists is set
                                        ' by the lookup.
                                        SelectFormFindTreeNode(tvwOrganisation, tnRoot, "OR" & strOrganisationId, bLevelExists)

                                        If bLevelExists = False Then
                                            'create the node
                                            bLevelExists = False
                                            SelectFormFindTreeNode(tvwOrganisation, tnRoot, "OR" & strParentOrgId, bLevelExists)

                                            If bLevelExists = True Then
                                                'add the node to the relevant node.
                                                ndOrganisation = New TreeNode(strOrganisationName, 0, 1)
                                                ndOrganisation.Tag = "OR" & strOrganisationId
                                                ' Adds under the node left selected by the parent
                                                ' lookup just above.
                                                tvwOrganisation.SelectedNode.Nodes.Add(ndOrganisation)
                                                bNodeCreated = True
                                            End If
                                        End If
                                    End If
                                End If
                        End Select

                    Next

                    iGroupCount = iGroupCount + 1

                    ' Caps the loop at 100 passes, which also limits how deep the tree can go.
                    If iGroupCount > 100 Then
                        bExit = True
                    End If

                    ' A pass that adds nothing means no remaining row can be attached, so further
                    ' passes would change nothing.
                    If bNodeCreated = False Then
                        bExit = True
                    End If

                    bNodeCreated = False
                Loop

            End If

        End If

        'Cursor back to Arrow
        Cursor.Current = Cursors.Default

    End Function

#End Region

#Region "Function to check if user has access rights"
    ''' <summary>
    ''' Returns True when access restrictions are off. Otherwise it returns True only if the id
    ''' matches the part before "~" in one of the "*"-separated entries. For example, with "*2*1*",
    ''' "1" gives True and "3" gives False. The match is an exact string compare.
    ''' </summary>
    Private Function CheckLevelAccess(ByVal strOrgId As String) As Boolean

        Dim iCount As Integer
        Dim strOrganisation As String
        Dim strTmp As String

        'NB. If the system is setup not to check access levels
        '    then return true for all try calls to this function.
        'Get a default of false which is to not show the org level
        'in the listbox.
        CheckLevelAccess = False

        If mbLevelRestrictions = False Then
            CheckLevelAccess = True
            Exit Function
        End If

        'Get the String contain all the Organisations
        'that the user has access to
        strTmp = VelvidexUser.UserOrganisations

        'Step through the string and extract all the organisations
        'one by one.
        'NB. They are delimited by a "*"
        'String Format = *2*1*
        For iCount = 1 To GetStringCount(strTmp, "*") Step 1

            'Get the Organisation at position iCount separated by the "*" delimeter
            strOrganisation = GetStringPiece(strTmp, iCount, "*")
            ' The leading and trailing "*" give empty pieces, which are skipped here.
            If strOrganisation <> "" Then

                'Now GetStringPeice for OrgId
                strOrganisation = GetStringPiece(strOrganisation, 1, "~")

                'String has been set within the case access tokens and can be
                'compared here with the organisation chosen in the treeview
                If strOrgId = strOrganisation Then
                    CheckLevelAccess = True
                    Exit For
                End If

            End If
        Next iCount


    End Function

#End Region


End Class
