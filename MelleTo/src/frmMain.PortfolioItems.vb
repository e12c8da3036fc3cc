' Partial main-form code for creating, renaming and moving organisation, programme, project and
' initiative nodes in the tree, plus the meeting-sequence screen's load, save and minutes-list
' routines. Each tree node's Tag holds a two-letter type prefix ("OR", "PG", "PJ", "PI") followed
' by a numeric ID, and "OR1" is treated as the top node with no parent. The New* routines read the
' selected node, work out a default parent, show a dialog, and on success add a node through
' AddTreeNode. PopulateMeetingSequence loads MeetingSequence before PopulateMinutesList reads its
' Minutes. SaveItem and PopulateMeetingSequence both reset the shared flags mbSequenceModified,
' mbMinutesModified and mbActionsModified.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports System.Data.OleDb


Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Edits the node under the point ptTreeview rather than the selected node. It shows the edit
	''' dialog with the current name and parent, writes any new name back to the node, and calls
	''' MoveTreeNode when the dialog returns a different parent tag.
	''' </summary>
	Private Sub TreeviewNodeRenameMove(ByVal intSender As Integer)
		Dim frmWelleRioTreeEdit As New frmWelleRioTreeEdit
		Dim intCurrentItemID As Integer
		Dim intCurrentNodeParentId As Integer
		Dim intCurrentItemCode As Integer
		Dim strNodeText As String
		Dim strNewFullTag As String
		Dim strCurrentFullTag As String
		Dim strCurrentItemType As String
		Dim strCurrentNodeParentTag As String
		Dim strCurrentNodeParentType As String
		Dim strCurrentNodeParentCode As String
		Dim strCurrentNodeParentText As String
		Dim nodCurrentTreeNode As TreeNode
		
		' Sub routing to rename or move treenode items
		
		' intSender  0 = Tree
		' intSender  1 = PopupMenuItem
		
		' Get the active treenode
		Try
			' Any exception here is swallowed and leaves the node as Nothing, which the next check
			' turns into a silent exit.
			nodCurrentTreeNode = tvwMainLeft.GetNodeAt(ptTreeview)
		Catch
		End Try
		
		If nodCurrentTreeNode Is Nothing Then
			Exit Sub
		End If
		
		strCurrentFullTag = nodCurrentTreeNode.Tag
		strCurrentItemType = Strings.Left(strCurrentFullTag, 2)
		
		' From the popup menu only programmes, projects and initiatives can be edited; from the
		' tree, organisations are also allowed, and any other prefix exits below.
		If intSender = 1 And strCurrentItemType = "OR" Then
			Exit Sub
		End If
		
		If strCurrentItemType <> "OR" And strCurrentItemType <> "PG" And strCurrentItemType <> "PJ" And strCurrentItemType <> "PI" Then
			Exit Sub
		End If
		
		' The tag is split into type and ID, so "PJ42" gives type "PJ" and ID 42. An ID of 0 stops
		' the edit.
		intCurrentItemCode = Mid(strCurrentFullTag, 3)
		intCurrentItemID = Val(intCurrentItemCode)
		
		If intCurrentItemID = 0 Then
			Exit Sub
		End If
		
		strNodeText = nodCurrentTreeNode.Text
		
		' "OR1" has no parent, so both parent tags stay empty. For any organisation, strNewFullTag
		' is never reassigned after the dialog, so it still equals the parent tag and
		' organisations are only renamed, never moved.
		If strCurrentFullTag <> "OR1" Then
			strCurrentNodeParentTag = nodCurrentTreeNode.Parent.Tag
			strNewFullTag = strCurrentNodeParentTag
			strCurrentNodeParentType = Strings.Left(strCurrentNodeParentTag, 2)
			strCurrentNodeParentCode = Mid(strCurrentNodeParentTag, 3)
			intCurrentNodeParentId = Val(strCurrentNodeParentCode)
			strCurrentNodeParentText = nodCurrentTreeNode.Parent.Text
		Else
			strNewFullTag = ""
			strCurrentNodeParentTag = ""
			strCurrentNodeParentText = "n/a"
		End If
		
		With frmWelleRioTreeEdit
			.ID = intCurrentItemID
			.DefaultParentID = intCurrentNodeParentId
			.DisplayName = strNodeText
			.ParentName = strCurrentNodeParentText
			.DefaultParentType = strCurrentNodeParentType
			.ItemType = strCurrentItemType
			.Location = New Point(150, 100)
		End With
		
		frmWelleRioTreeEdit.ShowDialog()
		
		If frmWelleRioTreeEdit.ItemChanged Then
			With frmWelleRioTreeEdit
				strNodeText = .DisplayName
				If strCurrentItemType <> "OR" Then
					' The new parent tag is rebuilt from the dialog. ParentType "PG" with ParentID
					' 7 gives "PG7", which is then compared with the old parent tag.
					strNewFullTag = .ParentType.ToString & .ParentID.ToString
				End If
			End With
			nodCurrentTreeNode.Text = strNodeText
		End If
		
		frmWelleRioTreeEdit.Dispose()
		frmWelleRioTreeEdit = Nothing
		
		' MoveTreeNode runs only when the parent actually changed; a pure rename has already been
		' applied to the node text above.
		If strNewFullTag <> strCurrentNodeParentTag Then
			Call MoveTreeNode(tvwMainLeft, strCurrentNodeParentTag, strNewFullTag, _
				strCurrentFullTag, True)
		End If
		
		' The flag is True only while the edited node is reselected, and it is cleared straight
		' afterwards.
		mbTreeviewCancelSelect = True
		tvwMainLeft.SelectedNode = nodCurrentTreeNode
		mbTreeviewCancelSelect = False
		
	End Sub
	
	Private Sub mnuMainExitClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainExit.Click
		Me.Close()
	End Sub
	
	Private Sub mnuMainSaveClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainSave.Click
		Call SaveItem(True)
	End Sub
	
	Private Sub mnuMainAboutClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainAbout.Click
		Dim frmVelvidexAbout As New frmVelvidexAbout
		With frmVelvidexAbout
			.Location = Windows.Forms.Cursor.Position
		End With
		
		frmVelvidexAbout.ShowDialog()
		
		frmVelvidexAbout.Dispose()
		frmVelvidexAbout = Nothing
		
	End Sub
	
	Private Sub mnuNotifyShowClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNotifyShow.Click
		If Me.WindowState = Windows.Forms.FormWindowState.Minimized Then Me.WindowState = Windows.Forms.FormWindowState.Normal
		Me.Show()
		Me.BringToFront()
	End Sub
	
	''' <summary>
	''' Same restore-and-raise steps as the notify menu's Show item, so either way a minimised
	''' window comes back at normal size.
	''' </summary>
	Private Sub ntiNotifyIconDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ntiNotifyIcon.DoubleClick
		If Me.WindowState = Windows.Forms.FormWindowState.Minimized Then Me.WindowState = Windows.Forms.FormWindowState.Normal
		Me.Show()
		Me.BringToFront()
	End Sub
	
	''' <summary>
	''' If CheckDetailSave returns False, nothing changes. Otherwise the tree goes back to
	''' tnRootNode with the tag ID cleared, the sequence ID is reset to 0 and the minutes/actions
	''' tabs are disabled before the personnel dialog opens. The combo boxes are refilled once the
	''' dialog closes.
	''' </summary>
	Private Sub mnuMainPersonnelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMainPersonnel.Click
		If Not CheckDetailSave() Then Exit Sub
		
		If tnRootNode IsNot Nothing Then
			mstrCurrentTagID = ""
			tvwMainLeft.SelectedNode = tnRootNode
			tvwMainLeft.Focus()
		End If
		
		mintCurrentSequenceId = 0
		tabMinutesActions.SelectedTab = tbpMinutes
		tabMinutesActions.Enabled = False
		Call ClearControl()
		
		Dim frmPersonnelSelect As New frmPersonnelSelect
		frmPersonnelSelect.PersonnelModuleCall = True
		
		With frmPersonnelSelect
			.Location = New Point(250, 220)
		End With
		
		frmPersonnelSelect.ShowDialog()
		Call PopulateComboBoxes()
		
		frmPersonnelSelect.Dispose()
		frmPersonnelSelect = Nothing
		
	End Sub
	
	''' <summary>
	''' The toolbar, tree and main menus share these handlers. NewProject's two flags select the
	''' kind: (False, False) is a project, (True, False) a sub-project and (False, True) an
	''' initiative.
	''' </summary>
	Private Sub NewProgrammeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolbarNewProg.Click, mnuTreeviewNewProg.Click, mnuMainNewProg.Click
		NewProgramme(False)
	End Sub
	
	Private Sub NewProjectClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolbarNewProject.Click, mnuTreeviewNewProject.Click, mnuMainNewProject.Click
		NewProject(False, False)
	End Sub
	
	Private Sub NewInitiativeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreeviewNewInitiative.Click, mnuToolbarNewInitiative.Click, mnuMainNewInitiative.Click
		NewProject(False, True)
	End Sub
	
	Private Sub NewOrganisationClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolbarNewOrganisation.Click, mnuTreeviewNewOrganisation.Click, mnuMainNewOrganisation.Click
		NewOrganisation()
	End Sub
	
	Private Sub NewSubProgrammeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreeviewNewSubProgramme.Click, mnuToolbarNewSubProg.Click, mnuMainNewSubProg.Click
		NewProgramme(True)
	End Sub
	
	Private Sub NewSubProjectClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreeviewNewSubProject.Click, mnuToolbarNewSubProject.Click, mnuMainNewSubProject.Click
		NewProject(True, False)
	End Sub
	
	''' <summary>
	''' Works out a default parent from the selected node, shows the programme dialog, and adds a
	''' "PG" node when the dialog reports success. The dialog's NewProgramme flag is cleared before
	''' showing and read afterwards as the success signal.
	''' </summary>
	Private Function NewProgramme(ByVal SubProgramme As Boolean) As Boolean
		Dim frmProgNew As New frmProgNew(SubProgramme)
		Dim nodCurrentTreeNode As TreeNode
		Dim strCurrentFullTag As String
		Dim strCurrentItemType As String
		Dim strCurrentItemID As String
		Dim strCurrentNodeText As String
		
		nodCurrentTreeNode = tvwMainLeft.SelectedNode
		If nodCurrentTreeNode Is Nothing Then Exit Function
		strCurrentFullTag = nodCurrentTreeNode.Tag
		strCurrentNodeText = nodCurrentTreeNode.Text
		
		strCurrentItemType = Strings.Left(strCurrentFullTag, 2)
		strCurrentItemID = Mid(strCurrentFullTag, 3)
		
		If SubProgramme Then
			' New work
			' If SubProgramme = True then the current node will be the parent of the new node, so
			' the current Programme item is the default parent for the new programme not the new one
			If Not strCurrentItemType = "OR" And Not strCurrentItemType = "PG" Then strCurrentItemID = "" 'If parent of the new programme is not programme or organisation then clear the tag
			' For a sub-programme, the code steps up to the selected node's parent. Only when that
			' parent is a programme do its ID and text replace the defaults.
			If nodCurrentTreeNode.Tag <> "OR1" Then
				nodCurrentTreeNode = tvwMainLeft.SelectedNode.Parent 'level up
				strCurrentFullTag = nodCurrentTreeNode.Tag
				If Strings.Left(strCurrentFullTag, 2) = "PG" Then
					strCurrentNodeText = nodCurrentTreeNode.Text 'Get the parent text for treeview
					strCurrentItemID = Mid(strCurrentFullTag, 3)
				End If
			End If
			
		Else
			' Existing work
			If Not strCurrentItemType = "OR" Then strCurrentItemID = ""
		End If
		
		' Fallback when no usable ID remains: step one level up from the selected node. If that
		' node is still not a permitted parent type, default to "OR1" with ID "1" and a blank
		' name. For example, a new programme from PJ5 under PJ2 clears the ID because PJ5 is not
		' "OR", then PJ2 is not "OR" either, so the default becomes "OR1".
		If strCurrentItemID = "" And nodCurrentTreeNode.Tag <> "OR1" Then
			'Check if it is not the first level of programme where ID is null(in case of no selection from the treeview)
			' Take the first parent item which is exist
			nodCurrentTreeNode = tvwMainLeft.SelectedNode.Parent 'level up
			strCurrentFullTag = nodCurrentTreeNode.Tag
			strCurrentNodeText = nodCurrentTreeNode.Text 'Get the parent text for treeview
			strCurrentItemType = Strings.Left(strCurrentFullTag, 2)
			strCurrentItemID = Mid(strCurrentFullTag, 3)
			If SubProgramme Then
				If Not strCurrentItemType = "OR" And Not strCurrentItemType = "PG" Then
					strCurrentItemID = "1"
					strCurrentFullTag = "OR1"
					strCurrentNodeText = ""
				End If
			Else
				If Not strCurrentItemType = "OR" Then
					strCurrentItemID = "1"
					strCurrentFullTag = "OR1"
					strCurrentNodeText = ""
				End If
			End If
		End If
		
		With frmProgNew
			.NewProgramme = False
			' Val of an empty ID gives 0, so the dialog opens with no default parent.
			.DefaultParentID = Val(strCurrentItemID)
			.DefaultParentName = strCurrentNodeText
			.Location = New Point(250, 220)
		End With
		frmProgNew.ShowDialog()
		
		If frmProgNew.NewProgramme Then
			' A sub-programme is attached under a "PG" parent and a top-level programme under an
			' "OR" parent, both using the parent ID the dialog left in txtParentID. The new node's
			' ID and name come from mintCurrentProgId and mstrProgrammeName.
			strCurrentFullTag = IIf(SubProgramme, "PG" & frmProgNew.txtParentID.Text, "OR" & frmProgNew.txtParentID.Text)
			'Added a new treenode to the tree structure
			Call AddTreeNode(tvwMainLeft, strCurrentFullTag, "PG" & mintCurrentProgId.ToString, mstrProgrammeName, True)
			MsgBox("New Programme : '" & mstrProgrammeName & "' has been initialised.", MsgBoxStyle.Information, "Programme Initialisation.")
		End If
		
		frmProgNew.Dispose()
		frmProgNew = Nothing
		
	End Function
	
	''' <summary>
	''' Shared by projects, sub-projects and initiatives. A sub-item defaults to a parent project,
	''' while a project or initiative defaults to an organisation or programme, and initiatives keep
	''' a default only from an organisation.
	''' </summary>
	Private Function NewProject(ByVal bSubItem As Boolean, ByVal bInitiative As Boolean) As Boolean
		
		Dim frmProjectNew As New frmProjectNew(bSubItem, bInitiative)
		Dim nodCurrentTreeNode As TreeNode
		Dim strCurrentFullTag As String
		Dim strCurrentNodeText As String
		Dim strCurrentItemType As String
		Dim strCurrentItemID As String
		Dim strCurrentOrgID As String
		Dim strCurrentProgID As String
		
		nodCurrentTreeNode = tvwMainLeft.SelectedNode
		
		If nodCurrentTreeNode Is Nothing Then Exit Function
		strCurrentNodeText = nodCurrentTreeNode.Text
		strCurrentFullTag = nodCurrentTreeNode.Tag
		strCurrentItemType = Strings.Left(strCurrentFullTag, 2)
		strCurrentItemID = Mid(strCurrentFullTag, 3)
		
		' Outside sub-items, only an organisation or programme selection keeps its ID as the
		' default.
		If Not strCurrentItemType = "OR" And Not strCurrentItemType = "PG" And Not bSubItem Then strCurrentItemID = ""
		
		' Initiatives keep a default ID only when an organisation is selected.
		If bInitiative Then If strCurrentItemType <> "OR" Then strCurrentItemID = ""
		
		If bSubItem Then
			' SubProject or Subinitiative
			'If bSubItem = True then the current node will be the parent of the new node, so
			' the current Project item is the default parent for the new programme not the new one
			If strCurrentItemType <> "PJ" Then
				strCurrentNodeText = ""
				strCurrentItemID = "" 'If it is not project item then clear ID to avoid default selection for parent
			ElseIf nodCurrentTreeNode.Tag <> "OR1" Then 
				nodCurrentTreeNode = tvwMainLeft.SelectedNode.Parent 'level up
				strCurrentFullTag = nodCurrentTreeNode.Tag
				If Strings.Left(strCurrentFullTag, 2) = "PJ" Then
					strCurrentNodeText = nodCurrentTreeNode.Text 'Get the parent text for treeview
					strCurrentItemID = Mid(strCurrentFullTag, 3)
				End If
			End If
		Else
			' New Project and not SubProject
			If Not strCurrentItemType = "OR" And Not strCurrentItemType = "PG" Then strCurrentItemID = ""
			
			' Same one-level-up fallback as for programmes, but with no "OR1" default: the ID is
			' simply cleared when the parent is neither an organisation nor a programme.
			If strCurrentItemID = "" And nodCurrentTreeNode.Tag <> "OR1" Then
				'Check if it is not the first level of programme where ID is null(in case of no selection from the treeview)
				' Take the first parent item which is exist
				nodCurrentTreeNode = tvwMainLeft.SelectedNode.Parent 'level up
				strCurrentFullTag = nodCurrentTreeNode.Tag
				strCurrentNodeText = nodCurrentTreeNode.Text 'Get the parent text for treeview
				strCurrentItemType = Strings.Left(strCurrentFullTag, 2)
				strCurrentItemID = Mid(strCurrentFullTag, 3)
				If Not strCurrentItemType = "OR" And Not strCurrentItemType = "PG" Then strCurrentItemID = ""
			End If
			
			'Project/iniatives in the first level programme
			If bInitiative And strCurrentItemType = "PG" Then strCurrentItemID = ""
			
			' Clearing the name along with the ID keeps the dialog from showing a parent name that
			' has no ID.
			If strCurrentItemID = "" Then strCurrentNodeText = ""
			
			'Default organisation or programme for frmProjectNew
			If strCurrentItemType = "OR" Then strCurrentOrgID = strCurrentItemID
			If strCurrentItemType = "PG" Then strCurrentProgID = strCurrentItemID
			
		End If
		
		With frmProjectNew
			.NewProject = False
			If bSubItem Then
				.DefaultProjectParentID = Val(strCurrentItemID)
				.DefaultProjectParentName = strCurrentNodeText
			Else
				.DefaultOrgID = Val(strCurrentOrgID)
				.DefaultProgID = Val(strCurrentProgID)
				' When the type is neither "OR" nor "PG", the ID was cleared above and so was the
				' text, which leaves both default names blank.
				If strCurrentItemType = "OR" Then
					.DefaultOrgName = strCurrentNodeText
					.DefaultProgName = ""
				Else
					.DefaultProgName = strCurrentNodeText
					.DefaultOrgName = ""
				End If
				
			End If
			.Location = New Point(250, 220)
		End With
		frmProjectNew.ShowDialog()
		
		If frmProjectNew.NewProject Then
			If bSubItem Then
				strCurrentFullTag = "PJ" & frmProjectNew.txtParentProjectID.Text
			Else
				' For non-sub items, the parent tag follows the dialog's radio choice: "PG" plus
				' txtProgId when Programme is checked, otherwise "OR" plus txtOrgId.
				strCurrentFullTag = IIf(frmProjectNew.rdoProgramme.Checked, "PG" & frmProjectNew.txtProgId.Text, "OR" & frmProjectNew.txtOrgId.Text)
			End If
			' Initiatives get the "PI" prefix, and projects and sub-projects get "PJ". Both use
			' the project ID and name held in mintCurrentProjectId and mstrProjectName.
			If bInitiative Then
				MsgBox("New Initiative : '" & mstrProjectName & "' has been initialised.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Initiative Creation.")
				Call AddTreeNode(tvwMainLeft, strCurrentFullTag, "PI" & mintCurrentProjectId.ToString, mstrProjectName, True)
			Else
				MsgBox("New Project : '" & mstrProjectName & "' has been initialised.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Project Initialisation.")
				Call AddTreeNode(tvwMainLeft, strCurrentFullTag, "PJ" & mintCurrentProjectId.ToString, mstrProjectName, True)
			End If
		End If
		
		frmProjectNew.Dispose()
		frmProjectNew = Nothing
	End Function
	
	''' <summary>
	''' Organisations can only be created under a selected organisation node. The dialog starts with
	''' OrgID 0, and a node is added only if it returns a non-zero ID.
	''' </summary>
	Private Function NewOrganisation() As Boolean
		Dim frmOrganisationEdit As New frmOrganisationEdit
		Dim intOrgID As Integer
		
		Dim nodCurrentTreeNode As TreeNode
		Dim strCurrentFullTag As String
		Dim strCurrentItemType As String
		Dim strCurrentItemID As String
		Dim strItemName As String
		
		nodCurrentTreeNode = tvwMainLeft.SelectedNode
		
		If nodCurrentTreeNode Is Nothing Then Exit Function
		
		strCurrentFullTag = nodCurrentTreeNode.Tag
		
		strCurrentItemType = Strings.Left(strCurrentFullTag, 2)
		
		If Not strCurrentItemType = "OR" Then
			MsgBox("A new organisation can only be created within another organisation.", MsgBoxStyle.Information, "Programme Initialisation.")
			Exit Function
		End If
		
		strCurrentItemID = Mid(strCurrentFullTag, 3)
		
		With frmOrganisationEdit
			.NewOrganisation = False
			.ParentOrgID = Val(strCurrentItemID)
			.OrgID = 0
			.Location = New Point(250, 220)
		End With
		frmOrganisationEdit.ShowDialog()
		
		If frmOrganisationEdit.NewOrganisation Then
			strItemName = frmOrganisationEdit.OrganisationName
			intOrgID = frmOrganisationEdit.OrgID
			If intOrgID <> 0 Then
				Call AddTreeNode(tvwMainLeft, strCurrentFullTag, "OR" & intOrgID.ToString, strItemName, True)
				MsgBox("New Organisation : '" & strItemName & "' has been initialised.", MsgBoxStyle.Information, "Programme Initialisation.")
			End If
			
		End If
		
		frmOrganisationEdit.Dispose()
		frmOrganisationEdit = Nothing
	End Function
	
	''' <summary>
	''' Clears the screen and then runs SequenceSearch(False).
	''' </summary>
	Public Sub PopulateData(ByVal bSearch As Boolean)
		Call ClearControl()
		Call SequenceSearch(False)
	End Sub
	
	''' <summary>
	''' Validates and saves when something is modified or when bDisplayOK asks for a save. The title
	''' is always required, and a meeting code is required only when the minutes changed. A
	''' validation exit returns False and leaves the modified flags set.
	''' </summary>
	Public Function SaveItem(Optional ByVal bDisplayOK As Boolean = True) As Boolean
		' Sets the fields and object and saves them to the database
		Dim bAllOK As Boolean = True
		
		If CheckModifiedFlag() Or bDisplayOK Then ' = True, or user requires a save
			
			If txtSequenceTitle.Text = "" Then
				MsgBox("Please enter a title for the meeting sequence.", MsgBoxStyle.Exclamation, "WelleRio")
				txtSequenceTitle.Focus()
				Exit Function
			End If
			
			If mbMinutesModified = True AndAlso txtMeetingCode.Text = "" Then
				MsgBox("Please enter a reference code for the minutes.", MsgBoxStyle.Information, "WelleRio")
				txtMeetingCode.Focus()
				Exit Function
			End If
			
			System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
			
			' The sequence is saved first, then the current minute. UpdateCurrentMinute sits on
			' the left of AndAlso, so the minute save is still attempted after a failed sequence
			' save, and either failure makes the result False.
			bAllOK = SaveSequence(True)
			
			If mbMinutesModified = True AndAlso (txtMeetingCode.Tag = "NEW" Or lvwMinutesList.SelectedItems.Count > 0) Then
				' Minute has been modified and is new or selected
				bAllOK = UpdateCurrentMinute() AndAlso bAllOK
			End If
			
			' With bDisplayOK False and nothing modified, the whole block is skipped and the flags
			' are simply cleared with a True result.
			If bDisplayOK And bAllOK Then
				
				MsgBox("Meeting Minutes have been saved.", MsgBoxStyle.Information, "WelleRio")
				
			End If
		End If
		
		' The flags are cleared when the saves succeeded or nothing needed saving. The validation
		' exits above and a failed save leave them set and return False.
		If Not bAllOK Then Return False
		
		mbSequenceModified = False
		mbMinutesModified = False
		mbActionsModified = False
		
		Return True
		
	End Function
	
	''' <summary>
	''' "A" replays the actions list click and "M" the minutes list click, passing the given list as
	''' sender. Any other code does nothing.
	''' </summary>
	Public Function SelectListViewItem(ByVal strListItem As String, ByVal ListView As ListView) As Boolean
		Dim strItemText As String
		
		strItemText = strListItem
		
		Select Case strItemText
			Case "A"
				Call lvwActionsListClick(ListView, New System.EventArgs)
			Case "M"
				Call lvwMinutesListClick(ListView, New System.EventArgs)
		End Select
		
	End Function
	
	Public Function SelectChildFormItem(ByVal strFormType As String, ByVal intTableItemId As Integer, ByVal intChildTableItemId As Integer) As Boolean
		
	End Function
	
	''' <summary>
	''' On a confirmed selection, the chosen sequence ID and the selection type, ID and name are
	''' copied into form fields and the level label is set from the type code. An unknown code
	''' leaves the label empty. Errors are reported, the screen is cleared, False is returned and
	''' the dialog is disposed.
	''' </summary>
	Private Function Search(Optional ByVal bUseTreeNode As Boolean = False) As Boolean
		
		Dim frmWelleRioSelect As New frmWelleRioSelect
		Dim strLevelType As String = ""
		
		On Error GoTo ErrorCatch
		
		' Select / Change the programme set that the user is currently working on
		With frmWelleRioSelect
			.Location = New Point(250, 220)
			.Text = "Minutes Selection"
		End With
		frmWelleRioSelect.ShowDialog()
		
		If frmWelleRioSelect.SequenceSelected Then
			With frmWelleRioSelect
				mintCurrentSequenceId = .CurrentSequenceID
				mstrCurrentSelectionType = .CurrentSelectionType
				mintCurrentSelectionID = .CurrentSelectionID
				mstrCurrentSelectionName = .CurrentSelectionName
			End With
			Search = True
			
			Select Case mstrCurrentSelectionType
				Case "ORG"
					strLevelType = "Organisation"
				Case "SPG", "PRG"
					strLevelType = "Programme"
				Case "PRJ"
					strLevelType = "Project"
				Case "SPJ"
					strLevelType = "Sub-Project"
				Case "INI"
					strLevelType = "Initiative"
			End Select
			
			lblLevelType.Text = strLevelType
			
		End If
		
		frmWelleRioSelect.Dispose()
		frmWelleRioSelect = Nothing
		Exit Function
		
ErrorCatch: 
		Call ExceptionHandler()
		Call ClearControl()
		Search = False
		If Not frmWelleRioSelect Is Nothing Then frmWelleRioSelect.Dispose() : frmWelleRioSelect = Nothing
		
	End Function
	
	''' <summary>
	''' Replaces MeetingSequence with a fresh object on mbAccessDatabase/mstrConn and retrieves
	''' mintCurrentSequenceId.
	''' </summary>
	Private Function PopulateMeetingSequence() As Boolean
		
		Dim strLevelType As String
		Dim strLevelText As String
		
		On Error GoTo OnError
		
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
		MeetingSequence = Nothing
		
		MeetingSequence = New CalreTia.MeetingSequence(mbAccessDatabase, mstrConn)
		
		With MeetingSequence
			' A failed retrieve with ID 0 sets up a new sequence: the Tag is "NEW", the level
			' comes from the current selection, and True is returned without loading the lists.
			' With a non-zero ID it returns False and leaves the controls untouched.
			If .Retrieve(mintCurrentSequenceId, True) = False Then
				'No records found
				If mintCurrentSequenceId = 0 Then
					
					'Programme Code tag is set up for new records.
					txtSequenceId.Text = mintCurrentSequenceId.ToString
					txtSequenceId.Tag = "NEW"
					txtSelectionId.Text = mintCurrentSelectionID.ToString
					txtSequenceLevelName.Text = mstrCurrentSelectionName
					.MeetingLevel = mstrCurrentSelectionType
					.MeetingLevelId = mintCurrentSelectionID
					PopulateMeetingSequence = True
					
					'Set the focus to the first control.
					txtSequenceTitle.Focus()
					Exit Function
				Else
					' No matching record found
					Exit Function
				End If
			End If
			
			' Found a matching record; proceed with populating controls
			
			txtSequenceId.Text = mintCurrentSequenceId.ToString
			txtSequenceId.Tag = ""
			txtSelectionId.Text = mintCurrentSelectionID.ToString
			txtSequenceLevelName.Text = mstrCurrentSelectionName
			txtSequenceTitle.Text = .MeetingTitle
			txtSequencePurpose.Text = .MeetingPurpose
			txtSequenceDefaultLocation.Text = .MeetingDefaultVenue
			' Date.MinValue (Nothing) marks an unset initial date; the picker then keeps its
			' current value.
			If .MeetingInitialDate <> Date.MinValue Then
				dtpSequenceInitialDate.Value = .MeetingInitialDate
			End If
			' Both day combos receive the same value; the frequency handler below decides which
			' one is visible.
			cboSequenceDay.SelectedValue = .MeetingDay.ToString
			cboSequenceWeekDay.SelectedValue = .MeetingDay.ToString
			cboSequenceFrequency.SelectedValue = .MeetingFrequency
			txtSequenceDateText.Text = .MeetingDateDesc
			' SelectionChangeCommitted fires only on user changes, so the handler is called
			' directly to match control visibility to the loaded frequency.
			cboSequenceDayChanged(cboSequenceFrequency, New System.EventArgs())
			txtSequenceTitle.Focus()
			
			strLevelType = .MeetingLevel.ToString
			
			Select Case strLevelType
				Case "ORG"
					strLevelText = "Organisation"
				Case "SPG", "PRG"
					strLevelText = "Programme"
				Case "PRJ"
					strLevelText = "Project"
				Case "SPJ"
					strLevelText = "Sub-Project"
				Case "INI"
					strLevelText = "Initiative"
			End Select
			
			lblLevelType.Text = strLevelText
			
		End With
		
		lvwDocuments.Items.Clear()
		Call ClearDocumentsFields()
		txtMeetingNotes.Text = ""
		txtMeetingNotes.Enabled = False
		
		Call PopulateMinutesList()
		Call PopulateActionsList()
		
		PopulateMeetingSequence = True
		mbSequenceModified = False
		mbMinutesModified = False
		mbActionsModified = False
		
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
		
		Exit Function
		
' Errors are reported, the controls cleared and False returned.
OnError: 
		Call ExceptionHandler()
		Call ClearControl()
		System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
		
	End Function
	
	''' <summary>
	''' cboSequenceDay stays hidden in every case. "D" shows the weekday combo read-only, "W" and
	''' "F" make it editable, and any other code shows the free-text "Details" box.
	''' </summary>
	Private Sub cboSequenceDayChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSequenceFrequency.SelectionChangeCommitted
		'Change the textlines in the minutes details section of the meeting screen
		
		cboSequenceDay.Visible = False
		cboSequenceDay.Enabled = False
		cboSequenceWeekDay.Visible = False
		cboSequenceWeekDay.Enabled = False
		txtSequenceDateText.Visible = False
		txtSequenceDateText.Enabled = False
		
		Select Case cboSequenceFrequency.SelectedValue
			Case "D"
				cboSequenceWeekDay.Visible = True
				lblSequenceDay.Text = "Day"
			Case "W", "F"
				cboSequenceWeekDay.Visible = True
				cboSequenceWeekDay.Enabled = True
				lblSequenceDay.Text = "Day"
			Case Else
				txtSequenceDateText.Visible = True
				txtSequenceDateText.Enabled = True
				lblSequenceDay.Text = "Details"
		End Select
		
	End Sub
	
	''' <summary>
	''' Needs MeetingSequence to be loaded. Each minute becomes a row with its code as the text and
	''' its meeting ID in the Tag, followed by date, creator name and venue sub-items. An empty list
	''' disables the minutes details group, and this routine does not re-enable it.
	''' </summary>
	Private Function PopulateMinutesList() As Boolean
		Dim lviMinutesListItem As ListViewItem
		Dim objMinute As CalreTia.Minute
		Dim strMinutesCreatedBy As String
		
		On Error GoTo OnError
		
		lvwMinutesList.Items.Clear()
		
		For Each objMinute In MeetingSequence.Minutes
			With objMinute
				' The creator ID is turned into a display name through the mntPersonnel reference
				' lookup.
				strMinutesCreatedBy = GetReferenceText(.MeetingMinutesCreatedBy.ToString, "mntPersonnel", False, 0)
				lviMinutesListItem = Nothing
				lviMinutesListItem = New ListViewItem(.MeetingCode)
				lviMinutesListItem.Tag = .MeetingId.ToString
				lviMinutesListItem.SubItems.Add(FormatDate(.MeetingDate, FormatDateType.DisplayDate))
				lviMinutesListItem.SubItems.Add(strMinutesCreatedBy)
				lviMinutesListItem.SubItems.Add(.MeetingActualVenue.ToString)
				Call lvwMinutesList.Items.Add(lviMinutesListItem)
			End With
		Next objMinute
		
		If lvwMinutesList.Items.Count = 0 Then grpMinutesDetails.Enabled = False
		
		Exit Function
		
OnError: 
		Call ExceptionHandler()
	End Function
End Class
