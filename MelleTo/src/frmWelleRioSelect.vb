' Lets the user choose a level (organisation, programme, sub-programme, project, sub-project or
' initiative), pick one entity at that level in a modal picker form, and then choose one of that
' entity's meeting sequences or a "create new" entry. Changing the radio button or pressing Select
' opens the matching picker. A confirmed pick stores the entity's ID and name and reloads the list
' from mtgMeetingSequence. OK stores the chosen row's ID and sets SequenceSelected before closing,
' and Cancel clears that flag. The caller reads the public properties after the form closes, and
' these properties are the same fields the handlers share.
Imports System.Windows.Forms

Public Class frmWelleRioSelect
    Inherits System.Windows.Forms.Form


#Region "Variables"
    ''' <summary>
    ''' Holds the Tag of the checked radio button, such as "ORG" or "PRJ", and is used as the
    ''' mtgMeetingLevel filter when the list is loaded.
    ''' </summary>
    Private mstrCurrentSelectionType As String = ""              '//The ref of the object previously selected
    ''' <summary>
    ''' Reset to 0 whenever the level changes, and set only when a picker confirms a choice; OK
    ''' refuses to close while it is 0.
    ''' </summary>
    Private mintCurrentSelectionID As Integer = 0                '//The ID of the object previously selected
    ''' <summary>
    ''' Set only by OK from the chosen row's Tag; the create-new row yields 0.
    ''' </summary>
    Private mintCurrentSequenceID As Integer = 0
    ''' <summary>
    ''' Name of the picked entity, copied into txtSelectedItem.
    ''' </summary>
    Private mstrCurrentSelectionName As String = ""
    ''' <summary>
    ''' True only after OK succeeds; Cancel sets it False, and closing the window another way leaves
    ''' its earlier value.
    ''' </summary>
    Private mbSequenceSelected As Boolean = False
#End Region

#Region "Construction and Destruction"
	'//Adds any initialization after the InitializeComponent() call
	'//
    Public Sub New()
		' PopulateData must run after InitializeComponent because it disables controls that
		' InitializeComponent creates.
		MyBase.New()

        InitializeComponent()

        PopulateData()

    End Sub
#End Region

#Region "Properties"
    Public Property SequenceSelected() As Boolean
        Get
            Return mbSequenceSelected
        End Get
        Set(ByVal Value As Boolean)
            mbSequenceSelected = Value
        End Set
    End Property
    Public Property CurrentSelectionType() As String
        Get
            Return mstrCurrentSelectionType
        End Get
        Set(ByVal Value As String)
            mstrCurrentSelectionType = Value
        End Set
    End Property
    Public Property CurrentSelectionID() As Integer
        Get
            Return mintCurrentSelectionID
        End Get
        Set(ByVal Value As Integer)
            mintCurrentSelectionID = Value
        End Set
    End Property
    Public Property CurrentSelectionName() As String
        Get
            Return mstrCurrentSelectionName
        End Get
        Set(ByVal Value As String)
            mstrCurrentSelectionName = Value
        End Set
    End Property
    Public Property CurrentSequenceID() As Integer
        Get
            Return mintCurrentSequenceID
        End Get
        Set(ByVal Value As Integer)
            mintCurrentSequenceID = Value
        End Set
    End Property

#End Region

#Region "Public Functions"
	''' <summary>
	''' Puts the form in its starting state: Select, the list and OK stay disabled until a level
	''' radio button is checked, and the tooltips guide the user to make that choice first.
	''' </summary>
	Private Sub PopulateData()

        btnSelect.Enabled = False
        lvwScheduleSelect.Enabled = False
        btnOK.Enabled = False
        ttpVelvidexMinutes.SetToolTip(grpSelection, "Please select an option type")
        ttpVelvidexMinutes.SetToolTip(grpSelectedItem, "Please select an option type first")

    End Sub

    ''' <summary>
    ''' Fills the list with the enabled sequences for the current level and entity, then appends a
    ''' create-new row. It returns True on success and False after ExceptionHandler runs; the
    ''' callers in this form ignore the result.
    ''' </summary>
    Public Function RetrieveMeetingSequenceList() As Boolean

        On Error GoTo L0

        Dim datData As New DataSet

        Dim strSQL As String

        Dim lvwItem As ListViewItem
        Dim datRow As DataRow
        Dim strID As String
        Dim strValue As String
        Dim strFrequency As String
        Dim strNextMeeting As String

        ' Clearing first means each reload replaces the rows rather than adding to them.
        lvwScheduleSelect.Items.Clear()

        ' Filters on both the level code and the entity ID, so the same ID at another level never
        ' matches; rows come back sorted by title.
        strSQL = "SELECT * " & _
                 "FROM mtgMeetingSequence  " & _
                 "WHERE mtgMeetingLevel = " & _
                 QueryString(mstrCurrentSelectionType) & " AND mtgMeetingLevelId = " & _
                 mintCurrentSelectionID & " ORDER BY mtgMeetingTitle"

        Call GetDataSet(datData, strSQL, Velvidex.SelectionType.None)

        If Not datData Is Nothing Then
            If datData.Tables.Count > 0 Then
                For Each datRow In datData.Tables(0).Rows
                    ' Only the exact text "1" hides a row; "0", empty or a null value, whose
                    ' ToString gives "", still lists it.
                    If datRow.Item("mtgSequenceDisabled").ToString <> "1" Then
                        strID = datRow.Item("mtgMeetingSequenceId").ToString
                        strValue = datRow.Item("mtgMeetingTitle").ToString
                        strFrequency = datRow.Item("mtgMeetingFrequency").ToString
                        ' The stored frequency code is turned into display text before it is
                        ' shown.
                        strFrequency = GetReferenceText(strFrequency, "mntFrequency", False, 0)
                        ' The next-meeting column is always left blank here.
                        strNextMeeting = ""
                        With lvwScheduleSelect
                            lvwItem = Nothing
                            lvwItem = New ListViewItem(strValue)
                            ' The sequence ID is kept as a string in Tag, and btnOKClick converts
                            ' it back to a number.
                            lvwItem.Tag = strID
                            lvwItem.SubItems.Add(strFrequency)
                            lvwItem.SubItems.Add(strNextMeeting)
                            .Items.Add(lvwItem)
                        End With
                    End If
                Next
            End If
        End If

        lvwItem = Nothing
        ' The create-new row is added after the database rows, so it comes last, and it is added
        ' even when no sequences exist.
        lvwItem = New ListViewItem("< Create a new sequence of meetings >")
        lvwItem.ForeColor = Color.Blue
        ' Val("NEW") gives 0, so choosing this row makes CurrentSequenceID 0.
        lvwItem.Tag = "NEW"
        lvwItem.SubItems.Add("")
        lvwItem.SubItems.Add("")
        lvwScheduleSelect.Items.Add(lvwItem)

        ' The create-new row guarantees at least one item, so the first row is selected: the first
        ' sequence by title, or the create-new row when no sequences exist.
        If lvwScheduleSelect.Items.Count > 0 Then
            lvwScheduleSelect.Items.Item(0).Selected = True
            lvwScheduleSelect.Items(0).EnsureVisible()
            lvwScheduleSelect.Select()
            lvwScheduleSelect.Focus()
        End If

        datData.Dispose()
        datData = Nothing

        Return True

' The normal path returns before reaching this label, so only a raised error gets here.
L0:
        Call ExceptionHandler()
        Return False

    End Function

#End Region

#Region "Private Functions, Subs and Methods"

	''' <summary>
	''' Closes only when an entity is picked and a row is selected. Example: with the create-new row
	''' selected, the ID becomes 0; with a row tagged "42", it becomes 42.
	''' </summary>
	Private Sub btnOKClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim intCurrentSelection As Integer = 0
        Dim lvwItem As ListViewItem

        ' The list can be empty if no entity has been picked yet, because only
        ' RetrieveMeetingSequenceList fills it.
        If lvwScheduleSelect.Items.Count = 0 Then
            MsgBox("Please select a meeting schedule before continuing to the Minutes and Actions module.", MsgBoxStyle.Information, "WelleRio")
            Exit Sub
        End If

        If lvwScheduleSelect.SelectedItems.Count = 0 Then
            MsgBox("Please select a meeting schedule before continuing to the Minutes and Actions module.", MsgBoxStyle.Information, "WelleRio")
            Exit Sub
        End If

        If mintCurrentSelectionID = 0 Then
            MsgBox("Please select a schedule item before continuing to the Minutes and Actions module.", MsgBoxStyle.Information, "WelleRio")
            Exit Sub
        End If

        lvwItem = lvwScheduleSelect.SelectedItems.Item(0)
        mintCurrentSequenceID = CInt(Val(lvwItem.Tag))
        mbSequenceSelected = True


        Me.Close()

	End Sub

	Private Sub btnCancelClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        mbSequenceSelected = False
        Me.Close()

	End Sub

	''' <summary>
	''' CheckedChanged fires for the button being unchecked as well as the one being checked, so the
	''' early exit makes the work run once per switch.
	''' </summary>
	Private Sub SelectItemCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoSelectOther.CheckedChanged, rdoSelectProgramme.CheckedChanged, rdoSelectSubProgramme.CheckedChanged, rdoSelectSubProject.CheckedChanged, rdoSelectProject.CheckedChanged, rdoSelectOrganisation.CheckedChanged, rdoSelectInitiative.CheckedChanged

        If Not sender.checked Then Exit Sub

        ttpVelvidexMinutes.SetToolTip(grpSelection, "")
        ttpVelvidexMinutes.SetToolTip(grpSelectedItem, "")

        Dim strGroupBoxText As String = "Current Meeting Schedules for Selected "

        btnSelect.Enabled = True
        lvwScheduleSelect.Enabled = True

        ' Each radio button's Tag supplies the level code that later goes into the SQL filter.
        mstrCurrentSelectionType = sender.tag

        ' Resetting the ID stops an entity from the previous level being paired with the new level
        ' code.
        mintCurrentSelectionID = 0

        Select Case mstrCurrentSelectionType
            Case "ORG"

                txtSelectedItem.Text = ""

                grpSelectedItem.Text = "Selected Organisation Level"

                strGroupBoxText += "Organisation Level"
                grpSelectedMinutes.Text = strGroupBoxText
                Call SelectOrganisation()
                Exit Select
            Case "PRG"

                txtSelectedItem.Text = ""

                grpSelectedItem.Text = "Selected Programme"

                strGroupBoxText += "Programme"
                grpSelectedMinutes.Text = strGroupBoxText
                Call SelectProgramme(False)


                Exit Select
            Case "PRJ"

                txtSelectedItem.Text = ""

                grpSelectedItem.Text = "Selected Project"
                strGroupBoxText += "Project"
                grpSelectedMinutes.Text = strGroupBoxText
                Call SelectProject(False, False)

                Exit Select
            Case "SPG"

                txtSelectedItem.Text = ""

                grpSelectedItem.Text = "Selected Sub-Programme"
                strGroupBoxText += "Sub-Programme"
                grpSelectedMinutes.Text = strGroupBoxText
                Call SelectProgramme(True)

                Exit Select
            Case "SPJ"

                txtSelectedItem.Text = ""

                grpSelectedItem.Text = "Selected Sub-Project"
                strGroupBoxText += "Sub-Project"
                grpSelectedMinutes.Text = strGroupBoxText
                Call SelectProject(True, False)

                Exit Select
            Case "INI"

                txtSelectedItem.Text = ""

                grpSelectedItem.Text = "Selected Initiative"
                strGroupBoxText += "Initiative"
                grpSelectedMinutes.Text = strGroupBoxText
                Call SelectProject(False, True)

                Exit Select
            ' For "OTH", no picker opens and the ID stays 0, so OK reports that a schedule item
            ' must be chosen first.
            Case "OTH"

        End Select

        btnOK.Enabled = True


	End Sub

	''' <summary>
	''' Shows the organisation picker modally. Only when it reports ChangeOrganisation as True are
	''' its ID and name taken and the list reloaded; otherwise the ID stays as it was.
	''' </summary>
	Private Sub SelectOrganisation()

        Dim fra As New frmOrganisationSelect

        On Error GoTo L0

        ' ChangeOrganisation is preset to False, so it is True after the dialog only if the picker
        ' set it.
        fra.ChangeOrganisation = False
        fra.OrganisationModuleCall = False
        fra.Location = New System.Drawing.Point(250, 220)
        fra.ShowDialog()

        If fra.ChangeOrganisation Then

            mintCurrentSelectionID = fra.OrganisationId
            mstrCurrentSelectionName = fra.OrganisationName
            Call Me.txtSelectedItem.Clear()
            txtSelectedItem.Text = mstrCurrentSelectionName
            Call RetrieveMeetingSequenceList()

        End If


        fra.Dispose()
        fra = Nothing

        Exit Sub

L0:
        Call ExceptionHandler()


	End Sub

	''' <summary>
	''' The flag selects the "SubProgramme" or "Programme" mode of the same picker; the flow after
	''' it matches SelectOrganisation.
	''' </summary>
	Private Sub SelectProgramme(ByVal bSubProgrammes As Boolean)

        Dim fra As frmProgSelect

        On Error GoTo L0

        If bSubProgrammes Then
            fra = New frmProgSelect("SubProgramme", "")
        Else
            fra = New frmProgSelect("Programme", "")
        End If

        fra.ChangeProgramme = False
        fra.ProgrammeModuleCall = False
        fra.Location = New System.Drawing.Point(250, 220)
        fra.ShowDialog()

        If fra.ChangeProgramme Then

            mintCurrentSelectionID = fra.ProgrammeId
            mstrCurrentSelectionName = fra.ProgrammeName
            Call Me.txtSelectedItem.Clear()
            txtSelectedItem.Text = mstrCurrentSelectionName
            Call RetrieveMeetingSequenceList()

        End If


        fra.Dispose()
        fra = Nothing

        Exit Sub

L0:
        Call ExceptionHandler()


	End Sub

	''' <summary>
	''' The initiative flag is checked first, so it wins if both flags are True. Otherwise
	''' bSubProjects chooses between the "SubProject" and "Project" modes.
	''' </summary>
	Private Sub SelectProject(ByVal bSubProjects As Boolean, ByVal bInitiatives As Boolean)

        Dim fra As frmProjectSelect

        On Error GoTo L0

        If bInitiatives Then
            fra = New frmProjectSelect(True)
        Else
            If bSubProjects Then
                fra = New frmProjectSelect(False, "SubProject", "")
            Else
                fra = New frmProjectSelect(False, "Project", "")
            End If
        End If

        fra.ChangeProject = False
        fra.ProjectModuleCall = False
        fra.Location = New System.Drawing.Point(250, 220)
        fra.ShowDialog()

        ' ChangeProject was preset to False before the dialog, so a cancelled pick leaves the ID,
        ' name and list unchanged.
        If fra.ChangeProject Then

            mintCurrentSelectionID = fra.ProjectId
            mstrCurrentSelectionName = fra.ProjectName
            Call Me.txtSelectedItem.Clear()
            txtSelectedItem.Text = mstrCurrentSelectionName
            Call RetrieveMeetingSequenceList()

        End If


        fra.Dispose()
        fra = Nothing

        Exit Sub

L0:
        Call ExceptionHandler()


	End Sub

	''' <summary>
	''' Reopens the picker for whichever radio button is checked, using the same labels as the radio
	''' handler. Unlike that handler, it does not reset the ID, so cancelling here keeps the earlier
	''' entity's ID even though the text box has been cleared.
	''' </summary>
	Private Sub btnSelectClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        Dim strGroupBoxText As String = "Current Meeting Schedules for Selected "

        If rdoSelectOrganisation.Checked Then
            txtSelectedItem.Text = ""
            grpSelectedItem.Text = "Selected Organisation Level"
            strGroupBoxText += "Organisation Level"
            grpSelectedMinutes.Text = strGroupBoxText
            Call SelectOrganisation()
        ElseIf rdoSelectProgramme.Checked Then
            txtSelectedItem.Text = ""
            grpSelectedItem.Text = "Selected Programme"
            strGroupBoxText += "Programme"
            grpSelectedMinutes.Text = strGroupBoxText
            Call SelectProgramme(False)
        ElseIf rdoSelectSubProgramme.Checked Then
            txtSelectedItem.Text = ""
            grpSelectedItem.Text = "Selected Sub-Programme"
            strGroupBoxText += "Sub-Programme"
            grpSelectedMinutes.Text = strGroupBoxText
            Call SelectProgramme(True)
        ElseIf rdoSelectProject.Checked Then
            txtSelectedItem.Text = ""
            grpSelectedItem.Text = "Selected Project"
            strGroupBoxText += "Project"
            grpSelectedMinutes.Text = strGroupBoxText
            Call SelectProject(False, False)
        ElseIf rdoSelectSubProject.Checked Then
            txtSelectedItem.Text = ""
            grpSelectedItem.Text = "Selected Sub-Project"
            strGroupBoxText += "Sub-Project"
            grpSelectedMinutes.Text = strGroupBoxText
            Call SelectProject(True, False)
        ElseIf rdoSelectInitiative.Checked Then
            txtSelectedItem.Text = ""
            grpSelectedItem.Text = "Selected Initiative"
            strGroupBoxText += "Initiative"
            grpSelectedMinutes.Text = strGroupBoxText
            Call SelectProject(False, True)
        End If


	End Sub

	''' <summary>
	''' Column index 2 is the third column, the next-meeting column, so only that column is sorted
	''' as a meeting date; every other column is passed with the flag False and intRef 0.
	''' </summary>
	Private Sub lvwScheduleSelectColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwScheduleSelect.ColumnClick

        Dim bMeetingDateSort As Boolean
        Dim intRef As Integer = 0

        If e.Column = 2 Then
            bMeetingDateSort = True
        End If

        Call ColumnClick(lvwScheduleSelect, e.Column, bMeetingDateSort, intRef)

    End Sub

#End Region

End Class
