' Creates a new programme, either under an organisation level or as a sub-programme under a parent
' programme, as chosen by the constructor flag. The constructor stores the flag and sets the
' captions through PopulateData. OnLoad then copies the DefaultParentID and DefaultParentName
' properties into the parent fields, so callers must set them between New and Show. The find
' button opens a programme or organisation selector, which writes the chosen id and name back into
' those fields. Next validates the input, saves a defaulted CalreTia.Programme record, publishes
' the new id, name and code to mintCurrentProgId, mstrProgrammeName and mstrProgrammeCode, and
' closes the form.
Option Strict Off
Option Explicit On

Public Class frmProgNew
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set to 1 in PopulateData; this form has only the one page.
	''' </summary>
	Private intCurrentPanel As Integer

	''' <summary>
	''' Becomes True only after a successful save, so a caller can read NewProgramme after the form
	''' closes to learn whether a programme was added.
	''' </summary>
	Private mbNewProgramme As Boolean ' Flag to indicate whether this is a new Programme or not
	''' <summary>
	''' A value of 0 is replaced by 1 in OnLoad before it is shown.
	''' </summary>
	Private mintDefaultParentId As Integer ' Holds the ID of the parent Organisation Level
    Private mstrDefaultParentName As String ' Holds the name of the parent Organisation Level
    ''' <summary>
    ''' Set only by the constructor; it selects the parent label, the validation message, which
    ''' selector opens and which parent column is saved.
    ''' </summary>
    Private mbSubProgramme As Boolean ' Indicates whether this is for a sub-programme

#Region "Properties"

	Property NewProgramme() As Boolean
    Get
        Return mbNewProgramme
    End Get
    Set(ByVal Value As Boolean)
        mbNewProgramme = Value
    End Set
    End Property

    Property DefaultParentID() As Integer
        Get
            Return mintDefaultParentId
        End Get
        Set(ByVal Value As Integer)
            mintDefaultParentId = Value
        End Set
    End Property

    Property DefaultParentName() As String
        Get
            Return mstrDefaultParentName
        End Get
        Set(ByVal Value As String)
            mstrDefaultParentName = Value
        End Set
    End Property

#End Region

	''' <summary>
	''' Runs from the constructor after InitializeComponent, before the form is shown, and sets the
	''' page captions to match mbSubProgramme.
	''' </summary>
	Private Function PopulateData() As Boolean
        ' Initialise the pages data

        '-----------------------------------------------------------------
		' Page 1 of the form (Programme Detail)
        '----------------------------------------------------------------- 

        intCurrentPanel = 1

        ' Set the caption text
        lblCaptionBoldText.Text = "Programme Name"
        lblCaptionRegularText.Text = "Enter the name of the programme"

        If mbSubProgramme Then
            lblControlParent.Text = "Parent Programme"
        Else
            lblControlParent.Text = "Organisation Level"
        End If

        pnlNew1.Visible = True

        btnNext.Enabled = True

        txtProgName.Focus()

    End Function

    ''' <summary>
    ''' The name is checked before the parent, and each failure focuses the control that needs
    ''' fixing. The form closes only when the save succeeds.
    ''' </summary>
    Private Sub btnNextClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        ' We must therefore be on page 1 of the form (Programme Detail)

        If txtProgName.Text = "" Then
            MsgBox("Please enter a name for the programme.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "WelleRio")
            txtProgName.Focus()
            Exit Sub
        End If
        ' The parent name is tested rather than the id, because OnLoad always puts a non-zero id
        ' in txtParentID even when no name was supplied.
        If (txtParentName.Text = "") Then
            If mbSubProgramme Then
                MsgBox("Please select the parent programme for this sub programme.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "WelleRio")
            Else
                MsgBox("Please select the programme organisation level.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "WelleRio")
            End If
            btnOrganisationFind.Focus()
            Exit Sub
        End If

        ' SaveNewProgramme shows its own error message, so a failed save just keeps the form open
        ' for another attempt.
        If Not SaveNewProgramme() Then Exit Sub
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only after Add succeeds, having also set NewProgramme and the shared
    ''' current-programme values.
    ''' </summary>
    Private Function SaveNewProgramme() As Boolean

        Dim clsProgramme As CalreTia.Programme
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        clsProgramme = Nothing
        clsProgramme = New CalreTia.Programme(mbAccessDatabase, mstrConn)
        ' Id 0 matches no row, so the new programme starts empty and inherits nothing from the
        ' currently selected one (its parents, funding details).
        Call clsProgramme.Retrieve(0, False)

        With clsProgramme
            .ProgrammeName = txtProgName.Text
            .ProgrammeCode = txtProgCode.Text
            .ProgrammeStatus = 1 ' Initialisation
            .ProgPercentComplete = 0
            .ProgrammeFunding = 0
            .ProgrammeManager = 0
            .ProgrammeDirector = 0
            .ProgPhases = 1 ' (Only the initialisation phase exists upon creation)
            .ProgDisabled = False
            ' Only one parent column is set; the other keeps the value left by the Retrieve(0)
            ' call.
            If mbSubProgramme Then
                ' Val reads the leading number in the text, so an empty or non-numeric id becomes
                ' 0.
                .ProgParentProgID = Val(txtParentID.Text)
                .ProgSubProgramme = True
            Else
                .ProgParentOrgID = Val(txtParentID.Text)
                .ProgSubProgramme = False
            End If
            .ProgStartDate = Now
            ' Date.MinValue marks dates that are not yet known for a programme in its
            ' initialisation phase.
            .ProgTargetDate = Date.MinValue
            .ProgForecastDate = Date.MinValue
            .ProgActualCompDate = Date.MinValue
            .ProgAnticipatedStartDate = Now
            .ProgAnticipatedCompDate = Date.MinValue
            .ProgOverallRAG = "G"
            .ProgTimescaleRAG = "G"
            .ProgBudgetRAG = "G"
            .ProgQualityRAG = "G"
            .ProgEssential = False
            .ProgTechnicalFactor = 0
            .ProgImportanceFactor = 0
            .ProgRiskFactor = 0
            .ProgPriorityFactor = ""
            .ProgBudgetCurrency = 1 ' Default to sterling for this version
            .ProgBudget = 0
            .ProgCostToDate = 0
            .ProgCostExpected = 0
            .ProgCostActual = 0
            .ProgBenefitExpected = 0
            .ProgBenefitActual = 0
            .ProgEffort = 0
            .ProgBackground = ""
            .ProgNotes = ""
            .ProgModifiedBy = CInt(VelvidexUser.UserID)
            .ProgModifiedDate = Today

            If Not (.Add()) Then
                MsgBox("Could not update Programme details.", MsgBoxStyle.Critical, "WelleRio")
                SaveNewProgramme = False
                Exit Function
            End If

            ' ProgrammeId is read after Add, so it holds the id given to the record that was just
            ' saved.
            mintCurrentProgId = .ProgrammeId

        End With

        ' The name and code are taken from the text boxes, which is what was saved into the
        ' record.
        mstrProgrammeName = txtProgName.Text
        mstrProgrammeCode = txtProgCode.Text

        NewProgramme = True
        SaveNewProgramme = True
        clsProgramme = Nothing

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Function

    ' Organisation Level Functions 
    Private Sub btnOrganisationFindClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOrganisationFind.Click
        ' The same button serves both modes, and mbSubProgramme decides which selector opens.
        If mbSubProgramme Then
            SelectProgramme()
        Else
            SelectOrganisation()
        End If
    End Sub

    Private Sub SelectProgramme()

        'this function will bring up the programme
        'selection form and then set the parameters
        'returned for the programme and programme name
        Dim objProgSelect As frmProgSelect

        objProgSelect = New frmProgSelect(SelectionType.Programme.ToString, "")
        On Error GoTo ErrorTrap
        objProgSelect.ChangeProgramme = False
        ' The current parent is passed as the default so the selector opens on it. An empty field
        ' gives 0.
        objProgSelect.DefaultProgrammeId = Val(txtParentID.Text)
        objProgSelect.ProgrammeModuleCall = False
        objProgSelect.Location = New System.Drawing.Point(250, 220)

        objProgSelect.ShowDialog()

        ' ChangeProgramme was cleared before ShowDialog, so True here means the user made a
        ' selection. Cancelling leaves both parent fields unchanged.
        If objProgSelect.ChangeProgramme = True Then
            txtParentID.Text = CStr(objProgSelect.ProgrammeId)
            txtParentName.Text = objProgSelect.ProgrammeName
        End If
        objProgSelect.Dispose()
        objProgSelect = Nothing

        Exit Sub
ErrorTrap:
        ExceptionHandler()
    End Sub

    ''' <summary>
    ''' Works like SelectProgramme but for organisation levels. Errors from the dialog are passed to
    ''' ExceptionHandler.
    ''' </summary>
    Private Function SelectOrganisation() As Boolean

        Dim objOrgSelect As frmOrganisationSelect

        objOrgSelect = New frmOrganisationSelect
        On Error GoTo ErrorTrap
        objOrgSelect.ChangeOrganisation = False
        objOrgSelect.DefaultOrganisationId = Val(txtParentID.Text)
        objOrgSelect.OrganisationModuleCall = False
        objOrgSelect.Location = New System.Drawing.Point(250, 220)

        objOrgSelect.ShowDialog()

        If objOrgSelect.ChangeOrganisation = True Then
            txtParentID.Text = CStr(objOrgSelect.OrganisationId)
            txtParentName.Text = objOrgSelect.OrganisationName
        End If
        objOrgSelect.Dispose()
        objOrgSelect = Nothing

        Exit Function

ErrorTrap:
        ExceptionHandler()

    End Function

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        MyBase.OnLoad(e)

        ' For example, a caller that never sets DefaultParentID gets "1" in txtParentID, while
        ' txtParentName stays as DefaultParentName, which may be empty.
        If mintDefaultParentId = 0 Then mintDefaultParentId = 1
        txtParentID.Text = mintDefaultParentId.ToString
        txtParentName.Text = mstrDefaultParentName
    End Sub

    ''' <summary>
    ''' The SubProgramme mode is fixed for the lifetime of the form.
    ''' </summary>
    Public Sub New(ByVal SubProgramme As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mbSubProgramme = SubProgramme
        PopulateData()

    End Sub
End Class
