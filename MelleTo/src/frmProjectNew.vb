' Collects a name, an optional reference and a parent for a new project or initiative, then writes
' the record through Project and closes. The constructor fixes the mode (sub-project, initiative
' or plain project), and PopulateData sets the labels and which parent choices are visible. The
' Default* properties must be set before the form loads, because OnLoad copies them once into the
' hidden id boxes and the parent name. The find button and the radio clicks open the selection
' dialog that fits the mode, and that dialog writes back the chosen id and name. btnNextClick
' validates the input, and SaveNewProject adds the record, copies its id, name and code into
' Velvidex and sets NewProject.
Imports CalreTia
Public Class frmProjectNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by the constructor; in this mode the parent must be an existing project and both
    ''' parent-type radios are hidden.
    ''' </summary>
    Dim mbSubProject As Boolean
    Dim intCurrentPanel As Integer
    ''' <summary>
    ''' Stays False until SaveNewProject succeeds, so a caller can read NewProject after the dialog
    ''' closes to tell a save from a cancel.
    ''' </summary>
    Dim mbNewProject As Boolean
    Dim mbInitiative As Boolean = False
    ''' <summary>
    ''' Capitalised and lower-case nouns used in captions and messages, filled by PopulateData from
    ''' the initiative flag.
    ''' </summary>
    Dim mstrItemText As String
    Dim mstrItemTextLC As String
    ''' <summary>
    ''' A value of zero means no default; if both this and the programme id are zero, OnLoad
    ''' substitutes organisation 1.
    ''' </summary>
    Dim mintDefaultOrgID As Integer
    Dim mintDefaultProgID As Integer
    Dim mstrDefaultOrgName As String
    Dim mstrDefaultProgName As String
    Dim mstrDefaultProjectParentName As String
    Dim mintDefaultProjectParentId As Integer
    ''' <summary>
    ''' Records which parent type txtParentName currently shows: True for a programme, False for an
    ''' organisation. OrgProgClick uses it to skip a needless dialog, and the select routines use it
    ''' to put the radio back on cancel.
    ''' </summary>
    Dim mbProgrammeParent As Boolean

    Public Property NewProject() As Boolean
        Get
            Return mbNewProject
        End Get
        Set(ByVal Value As Boolean)
            mbNewProject = Value
        End Set
    End Property

    Public Property [Initiative]() As Boolean
        Get
            Return mbInitiative
        End Get
        Set(ByVal Value As Boolean)
            mbInitiative = Value
        End Set
    End Property

    Public Property DefaultProgID() As Integer
        Get
            Return mintDefaultProgID
        End Get
        Set(ByVal Value As Integer)
            mintDefaultProgID = Value
        End Set
    End Property

    Public Property DefaultOrgID() As Integer
        Get
            Return mintDefaultOrgID
        End Get
        Set(ByVal Value As Integer)
            mintDefaultOrgID = Value
        End Set
    End Property

    Public Property DefaultProgName() As String
        Get
            Return mstrDefaultProgName
        End Get
        Set(ByVal Value As String)
            mstrDefaultProgName = Value
        End Set
    End Property

    Public Property DefaultOrgName() As String
        Get
            Return mstrDefaultOrgName
        End Get
        Set(ByVal Value As String)
            mstrDefaultOrgName = Value
        End Set
    End Property

    Public Property DefaultProjectParentID() As Integer
        Get
            Return mintDefaultProjectParentId
        End Get
        Set(ByVal Value As Integer)
            mintDefaultProjectParentId = Value
        End Set
    End Property

    Public Property DefaultProjectParentName() As String
        Get
            Return mstrDefaultProjectParentName
        End Get
        Set(ByVal Value As String)
            mstrDefaultProjectParentName = Value
        End Set
    End Property

    ''' <summary>
    ''' The flags are stored before PopulateData runs, so the labels follow them; setting Initiative
    ''' after construction does not relabel the form.
    ''' </summary>
    Public Sub New(ByVal SubProject As Boolean, ByVal bInitiative As Boolean)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mbSubProject = SubProject
        Initiative = bInitiative
        'Add any initialization after the InitializeComponent() call
        PopulateData()

    End Sub

    Private Function PopulateData() As Boolean

        mstrItemText = IIf(mbInitiative, "Initiative", "Project")
        mstrItemTextLC = IIf(mbInitiative, "initiative", "project")

        intCurrentPanel = 1
        Me.Text = "Create a new " & mstrItemTextLC
        lblCaptionBoldText.Text = IIf(mbInitiative, "Initiative", "Project Name")
        lblCaptionRegularText.Text = "Enter the name and reference number for the " & mstrItemTextLC

        lblItemName.Text = IIf(mbInitiative, "Initiative", "Project name")
        lblItemRef.Text = mstrItemText & " reference number (optional)"
        ' Initiative is tested first, so it wins when both flags are True; an initiative can only
        ' hang under an organisation.
        If mbInitiative Then
            lblProjectParent.Visible = False
            rdoProgramme.Visible = False
            rdoOrganisation.Visible = True
        ElseIf mbSubProject Then
            lblProjectParent.Visible = True
            rdoProgramme.Visible = False
            rdoOrganisation.Visible = False
        Else
            lblProjectParent.Visible = False
            rdoProgramme.Visible = True
            rdoOrganisation.Visible = True
        End If

        pnlNew1.Visible = True
        btnNext.Enabled = True
        txtProjectName.Focus()

    End Function

    ''' <summary>
    ''' The name is checked first, then only that a parent name is shown. A sub-project's parent id
    ''' is checked again in SaveNewProject, and the form stays open whenever the save returns False.
    ''' </summary>
    Private Sub btnNextClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        If txtProjectName.Text = "" Then
            MsgBox("Please enter a name for the " & mstrItemTextLC & " first.", MsgBoxStyle.Information, "WelleRio")
            txtProjectName.Focus()
            Exit Sub
        ElseIf txtParentName.Text = "" Then
            If mbSubProject Then
                MsgBox("Please select the parent project for this project.", MsgBoxStyle.Information, "WelleRio")
            Else
                MsgBox("Please select the associated programme or organisation level for this " & mstrItemTextLC & ".", MsgBoxStyle.Information, "WelleRio")
            End If

            btnParentFind.Focus()
            Exit Sub
        End If

        If SaveNewProject() Then
            Me.Close()
        End If

    End Sub

    Private Function SaveNewProject() As Boolean

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim objProject As Project

        ''populate new record...
        If mbSubProject And Val(txtParentProjectID.Text) = 0 Then
            MsgBox("Please select a parent project for this sub project.", MsgBoxStyle.Exclamation, "WelleRio")
            Return False
        End If
        objProject = Nothing
        objProject = New Project(Velvidex.mbAccessDatabase, Velvidex.mstrConn)
        ' Id 0 matches no row, so the record starts empty: a property not assigned below keeps its
        ' default (0 or empty) rather than the currently selected project's value.
        objProject.Retrieve(0, False)

        ' Fills a new record with fixed starting values: status 1, phase 1, every RAG "G", and
        ' zero costs, effort and factors.
        With objProject
            .ProjectName = txtProjectName.Text
            .ProjectCode = txtProjectCode.Text
            .ProjectStatus = 1
            .ProjectPercentComplete = 0
            .ProjectFunding = 0              ''ignore for now
            .ProjectManager = 0
            .ProjectPhase = 1
            ''.ProjectParentProgID already imported from previous form
            .ProjectDisabled = False
            ' Stored as the integer 1 or 0 rather than as a Boolean.
            .ProjectInitiative = IIf(mbInitiative, 1, 0)
            If mbSubProject Then
                .ProjectParentProjectID = Val(txtParentProjectID.Text)
                .ProjectSubProject = True
            Else
                ' Only one parent id is set; the other keeps its empty value from Retrieve(0). For
                ' example, with Programme checked and txtProgId "12", ProjectParentProgID becomes
                ' 12 and the organisation id is left alone.
                If rdoProgramme.Checked Then
                    .ProjectParentProgID = Val(txtProgId.Text)
                    .ProjectSubProject = False
                Else
                    .ProjectParentOrgID = Val(txtOrgId.Text)
                    ' An organisation id of 0, as when txtOrgId holds "0", falls back to
                    ' organisation 1, the same default OnLoad uses.
                    If .ProjectParentOrgID = 0 Then
                        .ProjectParentOrgID = 1
                    End If
                    .ProjectSubProject = False
                End If
            End If
            .ProjectStartDate = Now
            ' A time-only literal carries no date part, so these fields get DateTime's minimum
            ' date instead of a real date.
            .ProjectTargetDate = #12:00:00 AM#
            .ProjectForecastDate = #12:00:00 AM#
            .ProjectActualCompDate = #12:00:00 AM#
            .ProjectAnticipatedStartDate = Now
            .ProjectAnticipatedCompDate = #12:00:00 AM#
            .ProjectOverallRAG = "G"
            .ProjectTimescaleRAG = "G"
            .ProjectBudgetRAG = "G"
            .ProjectQualityRAG = "G"
            .ProjectEssential = False
            .ProjectTechnicalFactor = 0
            .ProjectImportanceFactor = 0
            .ProjectRiskFactor = 0
            .ProjectPriorityFactor = ""
            .ProjectBudgetCurrency = 1
            .ProjectBudget = 0
            .ProjectCostToDateOverride = False
            .ProjectCostToDate = 0
            .ProjectCostExpected = 0
            .ProjectCostActual = 0
            .ProjectBenefitExpected = 0
            .ProjectBenefitActual = 0
            .ProjectEffortInitial = 0
            .ProjectEffortToDate = 0
            .ProjectEffortForecast = 0
            .ProjectEffortActual = 0
            .ProjectBackground = ""
            .ProjectNotes = ""
            .ProjectAim = ""
            .ProjectPlan = False
            .ProjectPlanFile = ""
            .ProjectModifiedBy = Velvidex.VelvidexUser.UserID
            .ProjectModifiedDate = Today

            ' On failure the message is shown and False is returned, so btnNextClick leaves the
            ' form open for another try.
            If Not .Add() Then
                MsgBox("Could not create new Project.", MsgBoxStyle.Critical, "WelleRio")
                Return False
            Else
                ' ProjectId is read back after Add and, with the name and code, copied into
                ' Velvidex's shared fields.
                Velvidex.mintCurrentProjectId = .ProjectId
                Velvidex.mstrProjectName = .ProjectName
                Velvidex.mstrProjectCode = .ProjectCode

            End If

        End With

        NewProject = True
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return True

    End Function

    ''' <summary>
    ''' Turns the caller's defaults into the initial parent. For example, with org 0 and programme
    ''' 7, the boxes read "0" and "7", Programme is checked and the programme name is shown. With
    ''' both zero, org 1 is used with DefaultOrgName.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        MyBase.OnLoad(e)

        If mintDefaultOrgID = 0 And mintDefaultProgID = 0 Then
            mintDefaultOrgID = 1
        End If

        txtOrgId.Text = mintDefaultOrgID.ToString
        txtProgId.Text = mintDefaultProgID.ToString
        txtParentProjectID.Text = mintDefaultProjectParentId.ToString

        If mbSubProject Then
            txtParentName.Text = mstrDefaultProjectParentName
        Else
            ' When both defaults are non-zero, the organisation takes precedence and the programme
            ' id stays only in its hidden box.
            If mintDefaultOrgID <> 0 Then
                mbProgrammeParent = False
                rdoOrganisation.Checked = True
                txtParentName.Text = mstrDefaultOrgName
            Else
                mbProgrammeParent = True
                rdoProgramme.Checked = True
                txtParentName.Text = mstrDefaultProgName
            End If

        End If

    End Sub


    ''' <summary>
    ''' Chooses the dialog from the mode and the checked radio, so the parent type searched always
    ''' matches what is displayed.
    ''' </summary>
    Private Sub btnParentFindClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParentFind.Click

        'select project, programme, organisation id depending on current subject type
        If mbSubProject Then
            SelectProject()
        Else
            If rdoProgramme.Checked Then
                SelectProgramme()
            Else
                SelectOrganisation()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the organisation picker modally, starting at the current id. On confirm, it writes
    ''' back the id and name and marks an organisation as parent. Any error goes to
    ''' VelvidexUtilities.ExceptionHandler.
    ''' </summary>
    Private Sub SelectOrganisation()


        Dim frmSelectOrg As New frmOrganisationSelect
        Dim intOldID As Integer

        On Error GoTo ErrLabel

        frmSelectOrg.ChangeOrganisation = False
        frmSelectOrg.DefaultOrganisationId = Val(Me.txtOrgId.Text)
        frmSelectOrg.OrganisationModuleCall = False    '' this is because we are being called from outside the organisation module
        frmSelectOrg.Location = New Point(250, 220)

        intOldID = Val(txtOrgId.Text)
        frmSelectOrg.ShowDialog()

        If frmSelectOrg.ChangeOrganisation = True Then
            txtOrgId.Text = frmSelectOrg.OrganisationId
            txtParentName.Text = frmSelectOrg.OrganisationName
            mbProgrammeParent = False
        Else
            ' On cancel, a programme parent stays in place, so the Programme radio is checked
            ' again to agree with the name still shown.
            If mbProgrammeParent Then
                rdoProgramme.Checked = True
            End If
        End If

        frmSelectOrg.Dispose()
        frmSelectOrg = Nothing


        Exit Sub

ErrLabel:
        frmSelectOrg = Nothing
        VelvidexUtilities.ExceptionHandler()

    End Sub

    ''' <summary>
    ''' Mirrors SelectOrganisation for programmes: on confirm it stores the programme id and name
    ''' and sets mbProgrammeParent to True.
    ''' </summary>
    Private Sub SelectProgramme()
        Dim frmProgSelect As New frmProgSelect
        Dim intOldID As Integer

        On Error GoTo ErrLabel

        frmProgSelect.ChangeProgramme = False
        frmProgSelect.DefaultProgrammeId = Val(Me.txtProgId.Text)
        frmProgSelect.ProgrammeModuleCall = False    '' this is because we are being called from outside the programme module
        frmProgSelect.Location = New Point(250, 220)

        intOldID = Val(txtProgId.Text)
        frmProgSelect.ShowDialog()

        If frmProgSelect.ChangeProgramme = True Then
            txtProgId.Text = frmProgSelect.ProgrammeId
            txtParentName.Text = frmProgSelect.ProgrammeName
            mbProgrammeParent = True
        Else
            ' On cancel with an organisation as parent, the Organisation radio is restored to
            ' match the displayed name.
            If Not mbProgrammeParent Then
                rdoOrganisation.Checked = True
            End If

        End If

        frmProgSelect.Dispose()
        frmProgSelect = Nothing

        Exit Sub

ErrLabel:
        VelvidexUtilities.ExceptionHandler()

    End Sub

    ''' <summary>
    ''' Has no radio to restore, so a cancel simply leaves the previous parent id and name
    ''' unchanged.
    ''' </summary>
    Private Sub SelectProject()

        Dim frmProjectSelect As New frmProjectSelect(False)
        Dim intOldID As Integer

        On Error GoTo ErrLabel

        frmProjectSelect.ChangeProject = False
        frmProjectSelect.DefaultProjectId = Val(Me.txtParentProjectID.Text)
        frmProjectSelect.ProjectModuleCall = False
        frmProjectSelect.Location = New Point(250, 220)

        intOldID = Val(txtParentProjectID.Text)
        frmProjectSelect.ShowDialog()

        If frmProjectSelect.ChangeProject = True Then
            txtParentProjectID.Text = frmProjectSelect.ProjectId
            txtParentName.Text = frmProjectSelect.ProjectName

        End If


        frmProjectSelect.Dispose()
        frmProjectSelect = Nothing

        Exit Sub

ErrLabel:
        VelvidexUtilities.ExceptionHandler()


    End Sub

    ''' <summary>
    ''' Clicking the radio that already matches the parent does nothing; clicking the other one
    ''' opens that type's picker at once. For example, with an organisation parent, a click on
    ''' Programme opens SelectProgramme, and a cancel there checks Organisation again.
    ''' </summary>
    Private Sub OrgProgClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoProgramme.Click, rdoOrganisation.Click

        If rdoProgramme.Checked And mbProgrammeParent Then
            Exit Sub
        ElseIf rdoOrganisation.Checked And Not mbProgrammeParent Then
            Exit Sub
        Else
            Call btnParentFindClick(Me.btnParentFind, New System.EventArgs)
        End If

    End Sub

End Class
