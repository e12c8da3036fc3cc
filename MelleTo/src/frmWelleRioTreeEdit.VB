Partial Public Class frmWelleRioTreeEdit
	Inherits System.Windows.Forms.Form
	
    Private mstrName As String = ""
    Private mstrCode As String = ""
	Private mstrType As String
	Private mintID As Integer
    Private mintParentOrgID As Integer = 0
    Private mintParentProgID As Integer = 0
    Private mintParentProjectID As Integer = 0
    Private mintParentID As Integer = 0
    Private mstrParentType As String
    Private mstrDefaultParentType As String
    Private mintDefaultParentID As Integer
    Private mstrParentName As String
    Private mbItemChanged As Boolean
    Private mbSubProgramme As Boolean
    Private mbSubProject As Boolean
    Private mbProgrammeParent As Boolean
	
	Public Property DisplayName As String
		Get
			DisplayName = mstrName
		End Get
		Set(ByVal Value As String)
			mstrName = Value
		End Set
	End Property
	
	Public Property DisplayCode As String
		Get
			DisplayCode = mstrCode
		End Get
		Set(ByVal Value As String)
			mstrCode = Value
		End Set
	End Property
	
	
	Public Property ParentName As String
		Get
			ParentName = mstrParentName
		End Get
		Set(ByVal Value As String)
			mstrParentName = Value
		End Set
	End Property
	
    Public Property ItemType As String
        Get
            ItemType = mstrType
        End Get
        Set(ByVal Value As String)
            mstrType = Value
        End Set
    End Property
    Public Property DefaultParentType As String
        Get
            DefaultParentType = mstrDefaultParentType
        End Get
        Set(ByVal Value As String)
            mstrDefaultParentType = Value
        End Set
    End Property

    Public Property DefaultParentID As Integer
        Get
            DefaultParentID = mintDefaultParentID
        End Get
        Set(ByVal Value As Integer)
            mintDefaultParentID = Value
        End Set
    End Property

    Public Property ParentType As String
        Get
            ParentType = mstrParentType
        End Get
        Set(ByVal Value As String)
            mstrParentType = Value
        End Set
    End Property

    Public Property ParentID As Integer
        Get
            ParentID = mintParentID
        End Get
        Set(ByVal Value As Integer)
            mintParentID = Value
        End Set
    End Property

    Public Property ID As Integer
        Get
            ID = mintID
        End Get
        Set(ByVal Value As Integer)
            mintID = Value
        End Set
    End Property

    Public Property ItemChanged As Boolean
        Get
            ItemChanged = mbItemChanged
        End Get
        Set(ByVal Value As Boolean)
            mbItemChanged = Value
        End Set
    End Property

	
	Public Sub PopulateData()
		
		
	End Sub
	
	Private Sub FormLoad(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        txtName.Text = mstrName
        txtParentName.Text = mstrParentName

        Select Case mstrType

            Case "PG"
                mstrCode = VelvidexUtilities.GetProgrammeCode(mintID)
                txtCode.Text = mstrCode

            Case "PJ", "PI"
                mstrCode = VelvidexUtilities.GetProjectCode(mintID)
                txtCode.Text = mstrCode

            Case "OR"
                txtCode.Text = ""
                txtCode.Enabled = False

        End Select

        If mstrDefaultParentType = "PJ" And mstrType = "PJ" Then
            mbSubProject = True
        End If

        If mstrDefaultParentType = "PG" And mstrType = "PG" Then
            mbSubProgramme = True

        End If

        If mstrDefaultParentType = "PG" Then
            rdoProgramme.Checked = True
        End If

        If mstrDefaultParentType = "OR" Then
            rdoOrganisation.Checked = True

        End If

        If mstrType = "PJ" Then

            'UPGRADE_WARNING: Couldn't resolve default property of object IIf(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            mbProgrammeParent = IIf(mstrDefaultParentType = "PG", True, Not True)

        End If

        mstrParentType = mstrDefaultParentType
		mintParentID = mintDefaultParentID
		mintParentOrgID = 0
        mintParentProgID = 0
        mintParentProjectID = 0

        Select Case mstrParentType

            Case "OR"
                mintParentOrgID = mintDefaultParentID

            Case "PG"
                mintParentProgID = mintDefaultParentID

            Case "PJ"
                mintParentProjectID = mintDefaultParentID

        End Select

        'UPGRADE_WARNING: Couldn't resolve default property of object IIf(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        grpParentSelection.Enabled = IIf(mstrType = "OR", Not True, True)

        Select Case mstrType
            Case "PJ"

                If mbSubProject = True Then    ' The project is a sub-project - Organisation and programme lines disabled
                    rdoOrganisation.Visible = Not True
                    rdoProgramme.Visible = Not True
                    lblParentSelection.Visible = True
                    lblParentSelection.Text = "Parent project"
                Else
                    rdoOrganisation.Visible = True
                    rdoProgramme.Visible = True
                    lblParentSelection.Visible = Not True
                End If

                Me.Text = "Project Details"

            Case "PG"

                If mbSubProgramme Then    'The programme is a sub-programme - Organisation and programme lines disabled

                    rdoOrganisation.Visible = Not True
                    rdoProgramme.Visible = Not True
                    lblParentSelection.Visible = True
                    lblParentSelection.Text = "Parent programme"
                Else

                    rdoOrganisation.Visible = Not True
                    rdoProgramme.Visible = Not True
                    lblParentSelection.Text = "Parent organisation level"
                    lblParentSelection.Visible = True

                End If

                Me.Text = "Programme Details"

            Case "PI"

                rdoOrganisation.Visible = Not True
                rdoProgramme.Visible = Not True
                lblParentSelection.Text = "Parent organisation level"
                lblParentSelection.Visible = True
                Me.Text = "Initiative Details"

            Case "OR"
                rdoOrganisation.Visible = Not True
                rdoProgramme.Visible = Not True
                lblParentSelection.Text = "Parent organisation level"
                lblParentSelection.Visible = True
                Me.Text = "Organisation Level Details"

        End Select
		
	End Sub

    Private Sub btnOKClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click

        If txtName.Text = "" Then
            MsgBox("A name for the item must be entered. ", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
            txtName.Focus()
            Exit Sub
        End If
        If mstrName <> Trim(txtName.Text) Or mstrDefaultParentType <> mstrParentType Or mintDefaultParentID <> mintParentID Or mstrCode <> Trim(txtCode.Text) Then
			
            mstrName = Trim(txtName.Text)
            mstrCode = Trim(txtCode.Text)
            
            UpdateDetails()
            mbItemChanged = True
            
        End If
        
        Me.Close()
	End Sub


    Private Function UpdateDetails() As Boolean
        
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Select Case mstrType
            Case "OR"
                UpdateOrganisationDetails()
            Case "PG"
                UpdateProgrammeDetails()
            Case "PJ", "PI"
                UpdateProjectDetails()
        End Select

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Function
    Private Function UpdateOrganisationDetails() As Boolean
        Dim objOrganisation As CalreTia.Organisation
		
		
		objOrganisation = New CalreTia.Organisation(mbAccessDatabase, mstrConn)
		
		With objOrganisation
			
			.Retrieve(mintID, False)
			
			.OrganisationName = mstrName

            
            If .Update(mintID, False) Then
                UpdateOrganisationDetails = True
            Else
                MsgBox("An error has occurred during the update of the database.", MsgBoxStyle.Critical, "WelleRio")
            End If
			
		End With
		objOrganisation = Nothing
        
    End Function
    Private Function UpdateProgrammeDetails() As Boolean
		Dim objProgramme As CalreTia.Programme
		
		objProgramme = New CalreTia.Programme(mbAccessDatabase, mstrConn)
		
		With objProgramme
			
			.Retrieve(mintID, False)
			
			.ProgrammeName = mstrName
            .ProgrammeCode = mstrCode
			
            If mstrParentType = "PG" Then
                .ProgParentOrgID = 0
                .ProgParentProgID = mintParentID
            Else
                .ProgParentOrgID = mintParentID
                .ProgParentProgID = 0
            End If
            

			If .Update(mintID, False) Then
                UpdateProgrammeDetails = True
            Else
                MsgBox("An error has occurred during the update of the database.", MsgBoxStyle.Critical, "WelleRio")
            End If
			
		End With
		objProgramme = Nothing
	End Function
	
	Private Function UpdateProjectDetails() As Boolean
		Dim objProject As CalreTia.Project
		
		objProject = New CalreTia.Project(mbAccessDatabase, mstrConn)
		
		With objProject
			
			.Retrieve(mintID, False)
			
			.ProjectName = mstrName
            .ProjectCode = mstrCode
			Select Case mstrParentType
                Case "PJ"
                    .ProjectParentOrgID = 0
                    .ProjectParentProgID = 0
                    .ProjectParentProjectID = mintParentID
                Case "PG"
                    .ProjectParentOrgID = 0
                    .ProjectParentProgID = mintParentID
                    .ProjectParentProjectID = 0
                Case "OR"
                    .ProjectParentOrgID = mintParentID
                    .ProjectParentProgID = 0
                    .ProjectParentProjectID = 0
            End Select

            If .Update(mintID, False) Then
                UpdateProjectDetails = True
            Else
                MsgBox("An error has occurred during the update of the database.", MsgBoxStyle.Critical, "WelleRio")
            End If
			
		End With
		objProject = Nothing
	End Function
	
	Private Sub btnParentFindClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnParentFind.Click

        Select Case mstrType
            Case "PG"
                If mbSubProgramme Then
                    SelectProgramme()
                Else
                    SelectOrganisation()
                End If

            Case "PJ"
                If mbSubProject Then
                    SelectProject()
                Else
                    If rdoOrganisation.Checked Then
                        SelectOrganisation()
                    Else
                        SelectProgramme()
                    End If
                End If
            Case "PI"
                SelectOrganisation()

        End Select
        
    End Sub
    Private Sub SelectProgramme()
        Dim lfrmProgramme As frmProgSelect
        lfrmProgramme = New frmProgSelect(Velvidex.SelectionType.Programme.ToString, "")
        On Error GoTo Err_Handler

        With lfrmProgramme

            .ChangeProgramme = False
            .DefaultProgrammeId = mintParentProgID
            .ProgrammeModuleCall = False
            .Location = New Point(250, 220)

            .ShowDialog()

            If .ChangeProgramme Then
                mstrParentType = "PG"
                mintParentProgID = .ProgrammeId
                mintParentID = mintParentProgID
                txtParentName.Text = .ProgrammeName
                mbProgrammeParent = True

            Else
                If mstrType = "PJ" And mbProgrammeParent = Not (True) Then
                    rdoOrganisation.Checked = True
                End If
            End If
        End With
        lfrmProgramme.Dispose()

        lfrmProgramme = Nothing

        Exit Sub

Err_Handler:
        Call VelvidexUtilities.ExceptionHandler()
    End Sub
    Private Function SelectOrganisation() As Boolean
        Dim lfrmOrganisation As frmOrganisationSelect
        lfrmOrganisation = New frmOrganisationSelect
        On Error GoTo Err_Handler

        With lfrmOrganisation

            .ChangeOrganisation = False
            .DefaultOrganisationId = mintParentOrgID
            .OrganisationModuleCall = False
            .Location = New Point(250, 220)

            .ShowDialog()

            If .ChangeOrganisation Then

                mintParentOrgID = .OrganisationId
                mintParentID = mintParentOrgID
                txtParentName.Text = .OrganisationName
                mstrParentType = "OR"
                mbProgrammeParent = Not (True)

            Else
                If mstrType = "PJ" And mbProgrammeParent Then
                    rdoProgramme.Checked = True
                End If
            End If

        End With

        lfrmOrganisation = Nothing

        Exit Function

Err_Handler:
        Call VelvidexUtilities.ExceptionHandler()
        Exit Function
    End Function
    Private Sub SelectProject()
        Dim lfrmProject As frmProjectSelect
        lfrmProject = New frmProjectSelect(False)
        On Error GoTo Err_Handler

        With lfrmProject

            .ChangeProject = False
            .DefaultProjectId = mintParentProjectID
            .ProjectModuleCall = False
            .Location = New Point(250, 220)

            .ShowDialog()

            If .ChangeProject Then
                mintParentProjectID = .ProjectId
                mintParentID = mintParentProjectID
                txtParentName.Text = .ProjectName
                mstrParentType = "PJ"
            End If
        End With

        lfrmProject = Nothing

        Exit Sub

Err_Handler:
        Call VelvidexUtilities.ExceptionHandler()
    End Sub
	
    Private Sub OrgProgClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rdoProgramme.Click, rdoOrganisation.Click
        
        If (rdoProgramme.Checked And mbProgrammeParent = True) Then
            Exit Sub
        End If

        If (rdoOrganisation.Checked And mbProgrammeParent = Not (True)) Then
            Exit Sub
        End If
        Call btnParentFindClick(btnParentFind, New System.EventArgs())
    End Sub
End Class
