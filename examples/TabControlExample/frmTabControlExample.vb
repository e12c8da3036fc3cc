Option Strict Off

''' <summary>
''' Example host for CalreTia's MinITTabControl: signs in as the main program does
''' (/user= /pwd=, with its licence check) and opens the meeting sequence given as /seq=.
''' Every callback goes to the main program's helper of the same name.
''' </summary>
Public Class frmTabControlExample
    Inherits Form

    ''' <summary>
    ''' The control's own default Width and Height size the window in the constructor, before Dock
    ''' is set to Fill.
    ''' </summary>
    Public ReadOnly MinIT As New MinITTabControl
    Public ReadOnly btnSave As New Button With {.Text = "Save", .Dock = DockStyle.Bottom}

    <STAThread>
    Public Shared Sub Main()
        If Not SignIn() Then Exit Sub
        ' Val then CInt turns the /seq= value into the sequence id: "/seq=42" gives 42, while a
        ' missing or non-numeric value gives 0.
        Application.Run(New frmTabControlExample(CInt(Val(GetCommandLineValue("/seq=")))))
    End Sub

    ''' <summary>The main program's own start: configuration, command line, user and licence checks.</summary>
    Private Shared Function SignIn() As Boolean
        ' AndAlso stops at the first step that returns False, so later steps never run against a
        ' failed configuration or connection.
        If Not (modWelleRioXMLGeneral.PopulateConfigParameters() AndAlso VelvidexUtilities.GetCommandLineDetails() AndAlso
                VelvidexUtilities.GetDatabaseParameters() AndAlso VelvidexUtilities.GetUsersDatabaseDetails()) Then Return False
        ' Access levels are loaded only when the user access table flag is set; a failed load then
        ' stops sign-in.
        If Velvidex.mbUserAccessTable AndAlso Not VelvidexUtilities.RetrieveUserAccessLevels() Then Return False
        If Velvidex.mbLicenceCheckOn Then VelvidexUtilities.CheckLicenceDetails()
        If Velvidex.mbLicenceCheckOn And Velvidex.mbLicenceFailure Then
            If Velvidex.mstrCurrentMessage = "" Then Velvidex.mstrCurrentMessage = "Licence problems encountered."
            ' An empty message gets a default text, and the text "NONE" suppresses the box, but
            ' the licence entry window is still shown in both cases.
            If Velvidex.mstrCurrentMessage <> "NONE" Then MsgBox(Velvidex.mstrCurrentMessage, MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, Velvidex.mstrMessageCaption)
            Using frm As New frmWelleRioLicenceEntry
                frm.ShowDialog()
            End Using
            ' The licence is checked again only if a new one was entered; a failure that remains
            ' returns False, so Main exits without opening the form.
            If Velvidex.mbNewLicenceEntered Then VelvidexUtilities.CheckLicenceDetails()
            If Velvidex.mbLicenceFailure Then Return False
        End If
        VelvidexUtilities.PopulateReferenceData()
        Return True
    End Function

    Private Shared Function GetCommandLineValue(strKey As String) As String
        ' The command line is split on single spaces and the rest of the first piece that starts
        ' with the key is returned. For example, "/user=ann /seq=7" with "/seq=" gives "7". A
        ' value containing a space is cut at that space.
        For Each strPiece As String In Command().Split(" "c)
            If strPiece.StartsWith(strKey) Then Return strPiece.Substring(strKey.Length)
        Next
        Return ""
    End Function

    Public Sub New(intSequenceId As Integer)
        Text = Velvidex.mstrMessageCaption & " - " & Velvidex.VelvidexUser.UserName
        ClientSize = New Size(MinIT.Width, MinIT.Height + btnSave.Height)
        MinIT.Dock = DockStyle.Fill
        Controls.Add(MinIT)
        Controls.Add(btnSave)

        ' CalreTia's settings: the configuration file's database, with the reference data the control expects.
        CalreTia.Setup.GeneralSettings = New GeneralSettings(Velvidex.mstrConn, Velvidex.mbAccessDatabase, Now, Velvidex.mstrMessageCaption)
        CalreTia.Setup.GeneralSettings.DsReference = modWelleRioXMLGeneral.dsReference

        With MinIT
            ' Each lambda reads the shared value when the control calls it, so changes made after
            ' wiring are still seen.
            .GET_READ_ONLY = Function() Velvidex.mbReadOnly
            .GET_CURRENCY_SYMBOL = Function() Velvidex.mstrCurrencySymbol
            .GET_USER = AddressOf GetUser
            ' The control decides when Save is usable; this form never enables or disables the
            ' button itself.
            .SET_MAIN_SAVE_STATE = Sub(bState) btnSave.Enabled = bState
            .GET_REFERENCE_TEXT = AddressOf VelvidexUtilities.GetReferenceText
            .FORMAT_DATE = AddressOf VelvidexUtilities.FormatDate
            .FORMAT_SINGLE_LINE_DISPLAY = AddressOf VelvidexUtilities.FormatSingleLineDisplay
            .GET_PERSONNEL_COST = AddressOf VelvidexUtilities.GetPersonnelCost
            .GET_PERSON_FROM_MAIL_ADDRESS = AddressOf VelvidexUtilities.GetPersonFromMailAddress
            .GET_DATA_SET = AddressOf VelvidexUtilities.GetDataSet
            .COLUMN_CLICK = AddressOf VelvidexUtilities.ColumnClick
            .EXECUTE_SQL_STRING = AddressOf VelvidexUtilities.ExecuteSqlString
            .GET_DOCUMENT_EXTENSION = AddressOf VelvidexUtilities.GetDocumentExtension
            .GET_STRING_PIECE = AddressOf VelvidexUtilities.GetStringPiece
            .SEND_EMAIL = AddressOf VelvidexUtilities.SendEmail
            .GET_PERSONAL_REPORT_INITIALS = AddressOf VelvidexUtilities.GetPersonReportInitials
            .GET_EMAIL_ADDRESS = AddressOf VelvidexUtilities.GetEmailAddress
            .ADD_TREE_NODE = AddressOf VelvidexUtilities.AddTreeNode
            .FIND_TREE_NODE = AddressOf VelvidexUtilities.FindTreeNode
            .GET_ORGANISATION_CODE = AddressOf VelvidexUtilities.GetOrganisationCode
            .GET_PROGRAMME_CODE = AddressOf VelvidexUtilities.GetProgrammeCode
            .GET_PROJECT_CODE = AddressOf VelvidexUtilities.GetProjectCode
            .ApplicationPath = Velvidex.mstrApplicationPath
            .PopulateComboBoxes()
        End With

        ' The sequence's level gives the control its selection.
        Dim objSequence As New MeetingSequence
        objSequence.Retrieve(intSequenceId)
        MinIT.CurrentSequenceId = intSequenceId
        MinIT.CurrentSelectionType = objSequence.MeetingLevel
        MinIT.CurrentSelectionId = objSequence.MeetingLevelId
        ' "ORG" reads the organisation name, "PRG" and "SPG" share the programme lookup, and any
        ' other level, including an empty one, is looked up as a project.
        Select Case objSequence.MeetingLevel
            Case "ORG"
                MinIT.CurrentSelectionName = VelvidexUtilities.GetDatabaseField("orgOrganisation", "orgOrganisationName", objSequence.MeetingLevelId.ToString)
            Case "PRG", "SPG"
                MinIT.CurrentSelectionName = VelvidexUtilities.GetProgrammeName(objSequence.MeetingLevelId.ToString)
            Case Else
                MinIT.CurrentSelectionName = VelvidexUtilities.GetProjectName(objSequence.MeetingLevelId.ToString)
        End Select

        ' The lambda drops the event arguments; each click asks the control to save its current
        ' item.
        AddHandler btnSave.Click, Sub() MinIT.SaveItem()
    End Sub

    ''' <summary>Opens the sequence once the control has set up its grids (in its own OnLoad).</summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        MinIT.PopulateMeetingSequence()
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' When Check returns False, Cancel keeps the window open. The base method still runs, so
        ' FormClosing handlers see Cancel already set.
        If Not MinIT.Check() Then e.Cancel = True
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' A new CalreTia.User is built on every call, copying the signed-in user's fields at that
    ''' moment.
    ''' </summary>
    Private Function GetUser() As CalreTia.User
        Dim objUser = Velvidex.VelvidexUser
        Return New CalreTia.User With {.UserName = objUser.UserName, .UserID = objUser.UserID, .UserPassword = objUser.UserPassword, .UserLevel = objUser.UserLevel,
                                       .UserAccess = objUser.UserAccess, .UserOrganisations = objUser.UserOrganisations, .UserProgrammes = objUser.UserProgrammes, .UserProjects = objUser.UserProjects}
    End Function
End Class
