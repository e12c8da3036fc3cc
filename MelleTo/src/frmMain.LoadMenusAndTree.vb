Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	' Set the option indicdators.
	' eg, Portfolio Plan setup,  Project Reviews, etc
	
	Private Sub frmMainLoad(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim bOK As Boolean


        Velvidex.aVelvidexModule = Velvidex.VelvidexModule.WelleRio

        bOK = CheckSoftwareConfiguration()
        If bOK = False Then
            ' The tray icon is hidden before End, because End stops the process at once. It also
            ' means frmMainClosing and its preference save do not run.
            ntiNotifyIcon.Visible = False
            End
        End If

        If Velvidex.mbLicenceCheckOn = True Then
            Call VelvidexUtilities.CheckLicenceDetails()
        End If

        bOK = CustomiseInstallationDisplay()
        Call VelvidexUtilities.PopulateReferenceData()

        ' Populate the treeview and move to the top of the tree
        bOK = PopulateTreeView()
        If bOK = False Then
            MsgBox("Organisation structure could not be retrieved due to database retrieval problems. ", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "WelleRio")
            ntiNotifyIcon.Visible = False
            End
        End If

        sbrMain.Panels(0).Text = Velvidex.VelvidexUser.UserName
        sbrMain.Panels(2).Text = VB.IIf(Velvidex.mbReadOnly = True, "Read Only", "")


        ' Check user access to database options
        ' Update menus
        Call InitialiseMenus()

        ' If the initial user license check failed, get the licence details now
        If Velvidex.mbLicenceCheckOn And Velvidex.mbLicenceFailure Then
            ' The form is shown first so the message box and licence dialog have a visible owner.
            Me.Show()
            ' An empty message gets a default text. The value "NONE" suppresses the message box
            ' altogether.
            If Velvidex.mstrCurrentMessage = "" Then
                Velvidex.mstrCurrentMessage = "Licence problems encountered."
            End If
            If Velvidex.mstrCurrentMessage <> "NONE" Then
                MsgBox(Velvidex.mstrCurrentMessage, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "WelleRio")
            End If
            Dim mfrmLicenceEntry As New frmWelleRioLicenceEntry
            mfrmLicenceEntry.ShowDialog(Me)
            mfrmLicenceEntry.Dispose()
            mfrmLicenceEntry = Nothing
            ' The licence is only checked again if a new one was entered. A failure that remains
            ' after this ends the application.
            If Velvidex.mbNewLicenceEntered Then
                VelvidexUtilities.CheckLicenceDetails()
            End If
            If Velvidex.mbLicenceFailure = True Then
                ntiNotifyIcon.Visible = False
                End
            End If
        End If

        ' Populate the comboboxes
        Call PopulateComboBoxes()
        Call PopulateTabStructure()

        ' Initialise the attendee and action datagrids
        Call InitialiseAttendeeDataGrid()
        Call InitialiseActionUpdatesDataGrid()

        ' Clear the modified flags
        mbMinutesModified = False
        mbSequenceModified = False
        mbActionsModified = False

	End Sub
	
	Private Sub frmMainClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		
		' This runs on every close that gets this far. It does not cancel the close.
		Call modWelleRioXMLGeneral.SavePersonalPreferences()
		
	End Sub
	
	
	
	
	
	
	Private Function CustomiseInstallationDisplay() As Boolean
		
	End Function
	
	Public Function CheckSoftwareConfiguration() As Boolean
		
		' ** This is a generic routine that should exist in each
		' ** software element.
		' **
		' ** Checks all the general software configuration paraneters.
		' ** 1. Only one instance of the application permitted to run
		' ** 2. Check User Details
		' ** 3. Configuration file exists and contains the essential details
		' ** 4. Extract the command line details
		' ** 5. Populate the Logon variables
		' ** 6. Check the Logon
		' ** 7. Populate the datest used in the software
		
		
		CheckSoftwareConfiguration = False
		
		' Each step runs only if every earlier step returned True. The result stays False at the
		' first failure.
		If VelvidexUtilities.CheckAppDuplication() = True Then
			If modWelleRioXMLGeneral.PopulateConfigParameters() = True Then
				If VelvidexUtilities.GetCommandLineDetails() = True Then
					If VelvidexUtilities.GetDatabaseParameters() = True Then
						If VelvidexUtilities.GetUsersDatabaseDetails() = True Then
							
							' User access levels are read only when the access table option is on.
							' Otherwise the configuration passes without them.
							If Velvidex.mbUserAccessTable = True Then
								If VelvidexUtilities.RetrieveUserAccessLevels() = True Then
									CheckSoftwareConfiguration = True
								End If
							Else
								CheckSoftwareConfiguration = True
							End If
						End If
					End If
				End If
			End If
		End If
		
	End Function
	

    Private Sub ToolBarMainButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrMain.ButtonClick

        On Error GoTo LocalErr

        Select Case eventArgs.Button.Tag
            Case "Open", "New"
                ' Open and New both require pending changes to be resolved first, then run the
                ' same sequence search.
                If CheckDetailSave() = False Then Exit Sub
                SequenceSearch((False))

            Case "Save"
                SaveItem((True))

            Case "Cut"

            Case "Copy"

            Case "Paste"

            Case "Tasks"
                If CheckDetailSave() = False Then Exit Sub
                tabMinutesActions.Visible = False
                tabWelleRioTasks.Visible = True
                Me.Refresh()

                ' With the WelleRio tasks tab, task type is stored differently,
                ' as the task actionees are organisation, programme, project and project initiative,
                ' stored in ONE table
                ' Set the current task configuration - PORTFOLIO
                mstrCurrentTaskOption = "P"
                RetrieveTaskList()

        End Select

        Exit Sub

LocalErr:
        VelvidexUtilities.ExceptionHandler()

    End Sub

	Private Sub UpdateMenus(ByVal strCurrentOption As String)
		
		' Toggle the menus
		
	End Sub
	
	Private Sub InitialiseMenus()
		
		' Protect against user erased database rows
		' **** Check user access and update menus ****
		If Velvidex.VelvidexUser.UserAccess <> "0" Then
			' Hide the reporting menu
			mnuMainReporting.Visible = False
			' Hide the tools menu
			mnuMainTools.Visible = False
		Else
			' Show the tasks manager menu
			mnuMainTasksManager.Visible = True
		End If
		
		
	End Sub
	
	'****************************
	'        Treeview events     *
	'****************************
	
	Private Sub tvwMainLeftMouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles tvwMainLeft.MouseDown
        ' Right-clicking does not select a TreeView node. The popup and delete handlers find their
        ' node from this stored point.
        ptTreeview = New System.Drawing.Point(eventArgs.X, eventArgs.Y)
    End Sub

    Public Function PopulateTreeView() As Boolean

        ' Populate the left hand treeview

        On Error GoTo LocalErr

        ' Do not allow any selection processing until the tree is populated
        Velvidex.mbTreeviewCancelSelect = True

        PopulateTreeView = LoadPortfolioTreeView()

        ' Reset the tree node select
        Velvidex.mbTreeviewCancelSelect = False

        Exit Function

LocalErr:
        ' Reset the tree node select
        Velvidex.mbTreeviewCancelSelect = False
        VelvidexUtilities.ExceptionHandler()
        Exit Function

    End Function

	Private Function LoadPortfolioTreeView() As Boolean
		Dim bLoadComplete As Boolean
		Dim bTopNodeFound As Boolean
		Dim bDisabled As Boolean
		Dim bFound As Boolean
		Dim bProgrammeJustAdded As Boolean
		
		' Populate the left hand treeview with the portfolio entities.
		' Programmes, projects and project initiatives
		
		' NODE MUST INCLUDE ENTITY128 BECAUSE DATA BOUND COMBO CANNOT HANDLE A TAG
		' VALUE AND IS UNSUITABLE FOR LARGER DATASETS,
		
		On Error GoTo LocalErr
		
		' Clear the treeview before loading
		tvwMainLeft.Nodes.Clear()
		
		Dim strSQL As String
		Dim strOrganisationCode As String
		Dim rsOrganisation As DataSet
		Dim rsProgramme As DataSet
		Dim rsProject As DataSet
		Dim rsSequence As DataSet
		Dim drRow As DataRow
		Dim nodThis As System.Windows.Forms.TreeNode
		Dim intLoop As Integer
		Dim strFirstOrgLevel As String
		Dim strParentID As String
		Dim strName As String
		Dim strSortNumber As String
		Dim intIconIndex As Integer
		Dim intSelectIcon As Integer
		Dim bInitiative As Boolean
		Dim strOrgProject As String
		Dim strProgParentProg As String
		Dim bProgSubProgramme As Boolean
		Dim strProjParentPj As String
		Dim bProjSubProject As Boolean
		Dim strSequenceLevel As String
		
		strSQL = "SELECT orgOrganisationId, orgOrganisationName," & "orgOrganisationCode, orgParentOrgId, " & "orgDisabled " & " FROM orgOrganisation" & " ORDER BY orgOrganisationName"
		
		rsOrganisation = New DataSet
		If VelvidexUtilities.GetDataSet(rsOrganisation, strSQL, Velvidex.SelectionType.None) = False Then
			' Leaving here returns the default False. PopulateTreeView passes that on, and form
			' load treats it as fatal.
			Exit Function
		End If
		
		' Load the organisation treeview
		
		If Not rsOrganisation Is Nothing And rsOrganisation.Tables.Count > 0 Then
			intLoop = 1
			' Organisations are loaded in repeated passes over the same rows. Pass 1 adds only the
			' first row whose parent is "0" as the root. Each later pass adds any row whose parent
			' node is already in the tree. Loading stops when a pass adds nothing, or after 100
			' passes, so rows whose parent never appears are left out.
			Do While bLoadComplete = False
				
				' Enumerate the organisation dataset and search for nodes
				' that have already been added.
				' Continue while there are unmatched organisations to be searched.
				
				For Each drRow In rsOrganisation.Tables(0).Rows
					
					' Set the individual organisation values
					strSortNumber = drRow("orgOrganisationId").ToString
					strName = drRow("orgOrganisationName").ToString
					strOrganisationCode = drRow("orgOrganisationCode").ToString
					strParentID = drRow("orgParentOrgID").ToString
					bDisabled = IIf(drRow("orgDisabled").ToString = "1", True, False)
					
					Select Case intLoop
						Case 1
							' If the parent is an IT then the IT is the top node.
							' If the parent is another ou then search for the node. If found continue.
							
							If strParentID = "0" And bTopNodeFound = False Then
								
								nodThis = New System.Windows.Forms.TreeNode(strName, 0, 1)
								nodThis.Tag = "OR" & strSortNumber
								tvwMainLeft.Nodes.Add(nodThis)
								
								' Selecting the root is what the first FindTreeNode searches start
								' from. The later rows attach through whichever node FindTreeNode
								' leaves selected.
								tvwMainLeft.SelectedNode = nodThis 
								
								' Set the TOP NODE path.
								Velvidex.tnRootNode = nodThis
								
								strFirstOrgLevel = strSortNumber
								bTopNodeFound = True
								bProgrammeJustAdded = True
								
							End If
						Case Else
							
							If strSortNumber <> strFirstOrgLevel Then
								
								bFound = False
								' This duplicate check keeps each organisation to a single node
								' across passes. Because of it, a parent cycle in the data cannot
								' grow the tree without end.
								Call VelvidexUtilities.FindTreeNode(tvwMainLeft, Velvidex.tnRootNode, "OR" & strSortNumber, bFound)
								
								' Has this node already been entered.
								If bFound = False Then
									
									' Find the parent node.
									bFound = False
									Call VelvidexUtilities.FindTreeNode(tvwMainLeft, Velvidex.tnRootNode, "OR" & strParentID, bFound)
									
									' Parent node found. Create the child node and add it to the parent.
									If bFound = True Then
										
										nodThis = New System.Windows.Forms.TreeNode(strName, 0, 1)
										nodThis.Tag = "OR" & strSortNumber
										' The new node is added under SelectedNode, so this
										' depends on the FindTreeNode call just before it leaving
										' the matched parent selected. The same holds for every
										' later add in this function.
										tvwMainLeft.SelectedNode.Nodes.Add(nodThis)
										
										
										' Set the programmme modified flag
										bProgrammeJustAdded = True
										
									End If
								End If
							End If
					End Select
				Next drRow
				
				intLoop = intLoop + 1
				
				' Check for infinite loop and if so, terminate
				If intLoop > 100 Then
					bLoadComplete = True
				End If
				
				' Check that programme which do not have parents additted, still go get added
				If bProgrammeJustAdded = False Then
					bLoadComplete = True
				End If
				
				bProgrammeJustAdded = False
				
			Loop 
		End If
		
		' With no root organisation, nothing else can be attached. The function returns False, and
		' form load then ends the application.
		If bTopNodeFound = False Then
			Exit Function
		End If
		
		' Load the programme treeview
		rsProgramme = New DataSet
		
		' Extract all programmes
		strSQL = "SELECT prgProgrammeId, prgProgrammeName," & "prgProgrammeCode, prgProgParentOrgId, " & "prgProgParentProgID, prgProgSubProgramme, " & "prgProgDisabled " & " FROM prgProgramme" & " ORDER BY prgProgrammeName"
		
		If VelvidexUtilities.GetDataSet(rsProgramme, strSQL, Velvidex.SelectionType.None) = False Then
			Exit Function
		End If
		
		' First ADD the top level
		If Not rsProgramme Is Nothing And rsProgramme.Tables.Count > 0 Then
			For Each drRow In rsProgramme.Tables(0).Rows
				
				' Set the individual programme values
				strSortNumber = drRow("prgProgrammeId").ToString
				strName = drRow("prgProgrammeName").ToString
				strOrganisationCode = drRow("prgProgrammeCode").ToString
				strOrgProject = drRow("prgProgParentOrgID").ToString
				strProgParentProg = drRow("prgProgParentProgID").ToString
				bDisabled = IIf(drRow("prgProgDisabled").ToString = "1", True, False)
				bProgSubProgramme = IIf(drRow("prgProgSubProgramme").ToString = "1", True, False)
				
				' If an invalid parent programme ID remains in the database, make this node a sub node.
				If bProgSubProgramme = True And (strProgParentProg = "0" Or strProgParentProg = "") Then
					bProgSubProgramme = False
				End If
				
				' If not enabling viewing of sub programmes and project as programmes, remove ALL programme
				' children from this level in the treeview.
				If Velvidex.mbSubProgProjects = False And bProgSubProgramme = True Then
					bProgSubProgramme = False
				End If
				
				' Add a top level node
				If bProgSubProgramme = False And bDisabled = False Then
					
					' A programme with no parent organisation, or parent "0", is attached to OR1.
					If strOrgProject = "" Or strOrgProject = "0" Then
						strOrgProject = "1"
					End If
					
					strParentID = "OR" & strOrgProject
					
					bFound = False
					Call VelvidexUtilities.FindTreeNode(tvwMainLeft, Velvidex.tnRootNode, strParentID, bFound)
					
					' Parent node found. Create the child node and add it to the parent.
					If bFound = True Then
						nodThis = New System.Windows.Forms.TreeNode(strName, 2, 3)
						nodThis.Tag = "PG" & strSortNumber
						tvwMainLeft.SelectedNode.Nodes.Add(nodThis)
					End If
				End If
			Next drRow
			
			' Now add all lower level programmes
			If Velvidex.mbSubProgProjects = True Then
				' Sub-programmes are added in a single pass in name order. One whose parent is
				' itself a sub-programme is only attached if that parent's row came earlier.
				For Each drRow In rsProgramme.Tables(0).Rows
					
					' Set the individual programme values
					strSortNumber = drRow("prgProgrammeId").ToString
					strName = drRow("prgProgrammeName").ToString
					strOrganisationCode = drRow("prgProgrammeCode").ToString
					strOrgProject = drRow("prgProgParentOrgID").ToString
					strProgParentProg = drRow("prgProgParentProgID").ToString
					bProgSubProgramme = IIf(drRow("prgProgSubProgramme").ToString = "1", True, False)
					bDisabled = IIf(drRow("prgProgDisabled").ToString = "1", True, False)
					
					' If an invalid parent programme ID remains in the database, make this node a sub node.
					If bProgSubProgramme = True And Not (strProgParentProg = "0" Or strProgParentProg = "") Then
						
						If bDisabled = False Then
							strParentID = "PG" & strProgParentProg
							bFound = False
							Call VelvidexUtilities.FindTreeNode(tvwMainLeft, Velvidex.tnRootNode, strParentID, bFound)
							
							' Parent node found. Create the child node and add it to the parent.
							If bFound = True Then
								nodThis = New System.Windows.Forms.TreeNode(strName, 2, 3)
								nodThis.Tag = "PG" & strSortNumber
								tvwMainLeft.SelectedNode.Nodes.Add(nodThis)
							End If
						End If
					End If
				Next drRow
			End If
		End If
		
		rsProgramme.Dispose()
		rsProgramme = Nothing
		
		' Load the project treeview
		rsProject = New DataSet
		
		strSQL = "SELECT prjProjectId, prjProjectName, " & "prjProjectCode, prjProjectParentProgId, " & "prjProjectParentOrgId, prjProjectParentProjectID, " & "prjProjectSubProject, prjProjectDisabled, " & "prjProjectInitiative" & " FROM prjProject" & " ORDER BY prjProjectName"
		
		If VelvidexUtilities.GetDataSet(rsProject, strSQL, Velvidex.SelectionType.None) = False Then
			Exit Function
		End If
		
		If Not rsProject Is Nothing And rsProject.Tables.Count > 0 Then
			
			For Each drRow In rsProject.Tables(0).Rows
				
				' Set the individual project values
				strSortNumber = drRow("prjProjectId").ToString
				strName = drRow("prjProjectName").ToString
				strOrganisationCode = drRow("prjProjectCode").ToString
				strOrgProject = drRow("prjProjectParentOrgID").ToString
				strProgParentProg = drRow("prjProjectParentProgID").ToString
				strProjParentPj = drRow("prjProjectParentProjectID").ToString
				bInitiative = IIf(drRow("prjProjectInitiative").ToString = "1", True, False)
				bDisabled = IIf(drRow("prjProjectDisabled").ToString = "1", True, False)
				bProjSubProject = IIf(drRow("prjProjectSubProject").ToString = "1", True, False)
				
				' If an invalid parent project ID remains in the database, make this node a sub node.
				If bProjSubProject = True And (strProjParentPj = "0" Or strProjParentPj = "") Then
					bProjSubProject = False
				End If
				
				' If not enabling viewing of sub projects and project as projects, remove ALL project
				' children from this level in the treeview.
				If Velvidex.mbSubProgProjects = False And bProjSubProject = True Then
					bProjSubProject = False
				End If
				
				' Add a top level node
				If bProjSubProject = False And bDisabled = False Then
					
					' Initiatives are tagged PI and use icons 6/7; other projects are tagged PJ
					' and use icons 4/5. For example, project 12 flagged as an initiative gets tag
					' PI12.
					If bInitiative = True Then
						strSortNumber = "PI" & strSortNumber
						intIconIndex = 6
						intSelectIcon = 7
					Else
						strSortNumber = "PJ" & strSortNumber
						intIconIndex = 4
						intSelectIcon = 5
					End If
					
					' Exceptions. No programmes assigned
					
					strParentID = ""
					' Parent precedence is programme, then organisation, then OR1. For example,
					' parent programme 0 with parent organisation 0 gives OR0, which becomes OR1.
					If strProgParentProg <> "0" And strProgParentProg <> "" Then
						strParentID = "PG" & strProgParentProg
					End If
					
					If strParentID = "" And strOrgProject <> "" Then
						strParentID = "OR" & strOrgProject
					End If
					
					' If no parent is recorded, add this project to the portfolio node
					If strParentID = "" Or strParentID = "OR0" Then
						strParentID = "OR1"
					End If
					
					' Attach to the relevant top level node
					bFound = False
					Call VelvidexUtilities.FindTreeNode(tvwMainLeft, Velvidex.tnRootNode, strParentID, bFound)
					
					' Load the sub node
					If bFound = True Then
						nodThis = New System.Windows.Forms.TreeNode(strName, intIconIndex, intSelectIcon)
						nodThis.Tag = strSortNumber
						tvwMainLeft.SelectedNode.Nodes.Add(nodThis)
					End If
				End If
			Next drRow
			
			' Add all SUB PROJECTS in the second pass. (optional)
			If Velvidex.mbSubProgProjects = True Then
				' Sub-projects are attached in one name-ordered pass, so a parent sub-project must
				' appear earlier in this pass to be found.
				For Each drRow In rsProject.Tables(0).Rows
					
					' Set the individual project values
					strSortNumber = drRow("prjProjectId").ToString
					strName = drRow("prjProjectName").ToString
					strOrganisationCode = drRow("prjProjectCode").ToString
					strProjParentPj = drRow("prjProjectParentProjectID").ToString
					bProjSubProject = IIf(drRow("prjProjectSubProject").ToString = "1", True, False)
					bDisabled = IIf(drRow("prjProjectDisabled").ToString = "1", True, False)
					bInitiative = IIf(drRow("prjProjectInitiative").ToString = "1", True, False)
					
					If bProjSubProject = True And bDisabled = False Then
						
						' If an invalid parent programme ID remains in the database, do not add the node.
						If Not (strProjParentPj = "0" Or strProjParentPj = "") Then
							If bInitiative = True Then
								strSortNumber = "PI" & strSortNumber
								intIconIndex = 6
								intSelectIcon = 7
							Else
								strSortNumber = "PJ" & strSortNumber
								intIconIndex = 4
								intSelectIcon = 5
							End If
							' Attach to the relevant node
							strParentID = "PJ" & strProjParentPj
							bFound = False
							Call VelvidexUtilities.FindTreeNode(tvwMainLeft, Velvidex.tnRootNode, strParentID, bFound)
							
							' Load the sub node
							If bFound = True Then
								nodThis = New System.Windows.Forms.TreeNode(strName, intIconIndex, intSelectIcon)
								nodThis.Tag = strSortNumber
								tvwMainLeft.SelectedNode.Nodes.Add(nodThis)
							End If
						End If
					End If
				Next drRow
			End If
		End If
		
		rsProject.Dispose()
		rsProject = Nothing
		
		' Finally insert the sequence nodes
		rsSequence = New DataSet
		strSQL = "SELECT * FROM mtgMeetingSequence"
		
		If VelvidexUtilities.GetDataSet(rsSequence, strSQL, Velvidex.SelectionType.None) = False Then
			Exit Function
		End If
		
		
		If Not rsSequence Is Nothing And rsSequence.Tables.Count > 0 Then
			
			For Each drRow In rsSequence.Tables(0).Rows
				
				' Set the individual sequence values
				strSequenceLevel = drRow("mtgMeetingLevel").ToString
				Select Case strSequenceLevel
					Case "PRG", "SPG"
						strSequenceLevel = "PG"
					' INI levels are looked up under the PI prefix of initiative nodes. An unknown
					' level gives an empty prefix, and since every node tag has a prefix, that
					' sequence is not added.
					Case "PRJ", "SPJ"
						strSequenceLevel = "PJ"
					Case "INI"
						strSequenceLevel = "PI"
					Case "ORG"
						strSequenceLevel = "OR"
					Case Else
						strSequenceLevel = ""
				End Select
				
				strParentID = drRow("mtgMeetingLevelId").ToString
				strParentID = strSequenceLevel & strParentID
				
				' Sequence tags use the MS prefix plus the sequence id, for example MS7.
				' TreeViewSelect reads the id from this tag.
				strSortNumber = "MS" & drRow("mtgMeetingSequenceId").ToString
				strName = drRow("mtgMeetingTitle").ToString
				
				' Sequences are added to the tree at sub tree level
				bFound = False
				Call VelvidexUtilities.FindTreeNode(tvwMainLeft, Velvidex.tnRootNode, strParentID, bFound)
				
				' Load the sub node
				If bFound = True Then
					nodThis = New System.Windows.Forms.TreeNode(strName, 8, 9)
					nodThis.Tag = strSortNumber
					tvwMainLeft.SelectedNode.Nodes.Add(nodThis)
				End If
				
			Next drRow
		End If
		
		rsSequence.Dispose()
		rsSequence = Nothing
		
		' Expand the treeview on load
		tvwMainLeft.Nodes.Item(0).Collapse()
		tvwMainLeft.Nodes.Item(0).Expand()
		
		' Remove the selected node to prevent program from automatically selecting it
		tvwMainLeft.SelectedNode = Nothing 
		
		rsOrganisation.Dispose()
		rsOrganisation = Nothing
		
		LoadPortfolioTreeView = True
		
		Exit Function
		
LocalErr: 
		
		LoadPortfolioTreeView = False
		VelvidexUtilities.ExceptionHandler()
		Exit Function
		
	End Function
	
	Private Sub TreeViewSelect(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles tvwMainLeft.AfterSelect
		
		' Check for a cancelled node select.
		
		' NODE ID is stored in the NODE tag and contains the class and the ID number
		' The first 2 characters hold the class, the rest the class ID
		' eg, OR1 is the organisation node
		'     PG23 is programme 23
		'     PJ456 is project 456
		
		' This stores the current selection and is used to adjust screen contents
		
		' Store TAG and TEXT values to clean up if the text, but not the ID, can change
		
		On Error GoTo LocalErr
		
		Dim strIDString As String
		Dim intNodeID As Integer
		Dim strCurrentSelectionType As String
		Dim strCurrentSelectionName As String
		Dim strCurrentID As String
		Dim strCurrentTaggedIDString As String
		Dim intCurrentTaggedNodeID As Integer
		Dim strCurrentTaggedSelectionType As String
		Dim strCurrentTaggedSelectionName As String
		Dim strCurrentTaggedID As String
		Dim strCurrentSequence1ID As String
		
		' Reset the sequence counter
		strCurrentSequence1ID = ""
		
		' Exit if the selection process is cancelled.
		If Velvidex.mbTreeviewCancelSelect = True Then
			Exit Sub
		End If
		
		' Get the node ID details
		strCurrentID = eventArgs.Node.Tag.ToString
		strCurrentSelectionType = VB.Left(strCurrentID, 2)
		strIDString = Mid(strCurrentID, 3, Len(strCurrentID))
		intNodeID = CInt(Val(strIDString))
		strCurrentSelectionName = eventArgs.Node.Text
		
		
		' Prevent accidental double selection from activating anything.
		If strCurrentID = Velvidex.mstrCurrentTagID Then
			Exit Sub
		End If
		
		' Save the New tag value
		Velvidex.mstrCurrentTagID = strCurrentID
		
		' Only sequence nodes change the screen. Selecting an organisation, programme or project
		' just records its tag.
		If strCurrentSelectionType = "MS" Then
			
			' If the current tag EXISTS, refresh this
			' Get the parent node details for the sub node.
			strCurrentTaggedID = CStr(eventArgs.Node.Parent.Tag)
			strCurrentTaggedSelectionType = VB.Left(strCurrentTaggedID, 2)
			strCurrentTaggedIDString = Mid(strCurrentTaggedID, 3, Len(strCurrentTaggedID))
			strCurrentTaggedSelectionName = eventArgs.Node.Parent.Text
			
			' CInt raises an error on a non-numeric id, unlike Val above. That error goes to
			' LocalErr.
			mintCurrentSequenceId = CInt(strIDString)
			' Save the current selection values in form level storage
			mstrCurrentSelectionType = strCurrentTaggedSelectionType
			intCurrentTaggedNodeID = CInt(Val(strCurrentTaggedIDString))
			mintCurrentSelectionID = intCurrentTaggedNodeID
			mstrCurrentSelectionName = strCurrentTaggedSelectionName
			
			' Configure details to allow access
			tabMinutesActions.Enabled = True
			
			' Clear the attendee textbox and datagrid
			Call ClearControl()
			
			' Load the AGM details, attendees and actions
			Call PopulateMeetingSequence()
			
			' Configure as viewing minutes
			tabMinutesActions.SelectedTab = tbpMinutes
			tabMinutesActions.Visible = True
			tabWelleRioTasks.Visible = False
			btnBack.Visible = False
			btnSave.Enabled = True
			mnuMainSave.Enabled = True
			tbrMainSave.Enabled = True
			
			' Reset the modified flags
			mbMinutesModified = False
			mbSequenceModified = False
			mbActionsModified = False
		End If
		
		Exit Sub
		
LocalErr: 
		
		VelvidexUtilities.ExceptionHandler()
		Exit Sub
		
	End Sub
	
	Private Sub tvwMainLeftBeforeSelect(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwMainLeft.BeforeSelect
		
		' Exit if the selection process is cancelled.
		If Velvidex.mbTreeviewCancelSelect = True Then
			Exit Sub
		End If
		
		Dim strCurrentTagID As String
		Dim strCurrentSelectionType As String
		
		
		' Get the node ID details
		strCurrentTagID = eventArgs.Node.Tag.ToString
		strCurrentSelectionType = VB.Left(strCurrentTagID, 2)
		
		' *****Is the user managing tasks
		' Do not move away from a sequence selection until any changes have been saved.
		If strCurrentSelectionType = "MS" Then
			If CheckDetailSave = False Then
				eventArgs.Cancel = True
				
				Exit Sub
			End If
		End If
		
	End Sub
	
	Private Sub tvwMainLeftBeforeExpand(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwMainLeft.BeforeExpand
		
		Dim strCurrentTagID As String
		' Get the node ID details
		strCurrentTagID = eventArgs.Node.Tag.ToString
		
	End Sub
	
	Private Sub cmuTreeviewMainPopup(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmuTreeviewMain.Popup
		
		Dim strTagID As String
		Dim strTagType As String
		Dim nodThis As System.Windows.Forms.TreeNode
		
		' Get the item under the mouse pointer
		Try
			nodThis = tvwMainLeft.GetNodeAt(ptTreeview)
		Catch ex As Exception
		End Try
		
		If nodThis Is Nothing Then
			Exit Sub
		End If
		
		' Strip off the type indicator.
		strTagID = CStr(nodThis.Tag)
		strTagType = VB.Left(strTagID, 2)
		
		' RENAME, DELETE and MOVE functions
		
		mnuTreeviewDelete.Visible = False
		mnuTreeviewRename.Visible = True
		mnuTreeviewMove.Visible = True
		mnuTreeviewSeparator2.Visible = True
		
		'TREENODES SHOULD ONLY BE DELETED IF THEY ARE ORGANISATIONS ONLY
		If strTagType = "OR" Then
			mnuTreeviewMove.Visible = False
			' Delete is offered only for organisation nodes with no children, and never for OR1.
			If nodThis.Nodes.Count = 0 And Not strTagID = "OR1" Then
				mnuTreeviewDelete.Visible = True
			End If
		End If
		
		'SEQUENCES CANNOT BE MOVED
		If strTagType = "MS" Then
			' Move is hidden for organisation and sequence nodes. Rename stays available for every
			' node type.
			mnuTreeviewMove.Visible = False
		End If
		
	End Sub
	
	Private Sub mnuTreeviewDeleteClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTreeviewDelete.Click
		
		Dim intDeleteNodeID As Integer
		Dim strTagID As String
		Dim strTagType As String
		Dim intTagID As Integer
		Dim strTagName As String
		Dim nodThis As System.Windows.Forms.TreeNode
		
		' Get the item under the mouse pointer
		Try
			nodThis = tvwMainLeft.GetNodeAt(ptTreeview)
		Catch ex As Exception
		End Try
		
		If nodThis Is Nothing Then
			Exit Sub
		End If
		
		' These checks repeat the popup rules, so the delete is refused even if the menu item is
		' reached some other way.
		If nodThis.Nodes.Count <> 0 Then
			Exit Sub
		End If
		
		strTagID = CStr(nodThis.Tag)
		
		If strTagID = "OR1" Then
			Exit Sub
		End If
		
		' Strip off the type indicator.
		strTagType = VB.Left(strTagID, 2)
		
		If strTagType <> "OR" Then
			Exit Sub
		End If
		
		intTagID = CInt(Mid(strTagID, 3))
		intDeleteNodeID = CInt(Val(intTagID))
		
		' An id of 0 is never sent to OrganisationDelete.
		If intDeleteNodeID = 0 Then
			Exit Sub
		End If
		
		strTagName = nodThis.Text
		
		Try
			' The tree node is removed before the database delete. If OrganisationDelete fails,
			' the node stays out of the tree until the tree is reloaded.
			nodThis.Remove()
		Catch ex As Exception
			MsgBox("Error occurred in deleting the selected organisation level.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "WelleRio")
			Exit Sub
		End Try
		
		' ****** Delete OU code *******
		
		' Remove the OU db entries
		If VelvidexUtilities.OrganisationDelete(intDeleteNodeID) = True Then
			MsgBox("Organisation level " & strTagName & " has been deleted.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "WelleRio")
		Else
			MsgBox("Error occurred in deleting the selected organisation level.", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "WelleRio")
			Exit Sub
		End If
		
		' Selecting the root runs AfterSelect, which changes nothing on screen for an OR node.
		tvwMainLeft.SelectedNode = tvwMainLeft.Nodes.Item(0)
		
	End Sub
	
	Private Sub mnuTreeviewRenameClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTreeviewRename.Click
		' Argument 0 renames the node; 1 moves it.
		Call TreeviewNodeRenameMove(0)
	End Sub
	
	Private Sub mnuTreeviewMoveClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuTreeviewMove.Click
		Call TreeviewNodeRenameMove(1)
	End Sub
	
#Region "Controls"
#End Region 
End Class
