' Provides a dialog for adding or renaming an organisation. The caller presets OrganisationName,
' OrgID and ParentOrgID, then shows the form, and loading copies the name into the text box. On OK
' the trimmed name must not be blank, and it is saved through an Organisation object only when it
' differs from the preset name. The caller then reads ItemChanged and OrgID, which holds the
' generated id after an insert.
Imports CalreTia

Public Class frmOrganisationEdit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Declarations "
    Private mstrOrganisation As String
    Private mintOrgID As Integer
    Private mintParentOrgID As Integer
    Private mbItemChanged As Boolean
    Private mbNewOrganisation As Boolean
#End Region

#Region " Properties "
    Public Property NewOrganisation() As Boolean
        Get
            NewOrganisation = mbNewOrganisation
        End Get
        Set(ByVal Value As Boolean)
            mbNewOrganisation = Value
        End Set
    End Property

    Public Property OrganisationName() As String
        Get
            OrganisationName = mstrOrganisation
        End Get
        Set(ByVal Value As String)
            mstrOrganisation = Value
        End Set
    End Property

    Public Property OrgID() As Integer
        Get
            OrgID = mintOrgID
        End Get
        Set(ByVal Value As Integer)
            mintOrgID = Value
        End Set
    End Property

    Public Property ParentOrgID() As Integer
        Get
            ParentOrgID = mintParentOrgID
        End Get
        Set(ByVal Value As Integer)
            mintParentOrgID = Value
        End Set
    End Property


    Public Property ItemChanged() As Boolean
        Get
            ItemChanged = mbItemChanged
        End Get
        Set(ByVal Value As Boolean)
            mbItemChanged = Value
        End Set
    End Property
#End Region

#Region " Public functions "
    Public Sub PopulateData()

    End Sub
#End Region

#Region " Button Click "
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        'Validate data if required and save if necessary
        'Make sure that a new organisation Name has been entered
        If Trim(txtDescriptive.Text) = "" Then
            MsgBox("A name for the organisation must be entered. ", MsgBoxStyle.Exclamation, "WelleRio")
            txtDescriptive.Focus()
            Exit Sub
        End If

        ' A name that is unchanged after trimming skips the save, so ItemChanged stays False. The
        ' field takes the new name before saving, so OrganisationName returns it even if Update
        ' fails.
        If mstrOrganisation <> Trim(txtDescriptive.Text) Then
            mstrOrganisation = Trim(txtDescriptive.Text)
            If UpdateOrganisationEdit() Then
                mbItemChanged = True
            End If
        End If

        ' The form closes whether or not the save succeeded, so callers must check ItemChanged
        ' instead of assuming a write.
        Me.Close()

    End Sub
#End Region

#Region " Functions "

    ''' <summary>
    ''' Returns True only when Update reports success, and otherwise keeps the function's default of
    ''' False. An OrgID of 0 forces the insert path even if NewOrganisation was never set.
    ''' </summary>
    Private Function UpdateOrganisationEdit() As Boolean

        'Update the Organisation table
        Dim orgNewOrganisation As Organisation

        If mintOrgID = 0 Then
            mbNewOrganisation = True
        End If

        orgNewOrganisation = New Organisation(mbAccessDatabase, mstrConn)

        With orgNewOrganisation
            .Retrieve(mintOrgID, False)
            .OrganisationName = mstrOrganisation

            If mbNewOrganisation = True Then
                ' For a new organisation a parent id of 0 becomes 1. For example, OrgID 0 with
                ' ParentOrgID 0 is saved under parent 1, the id frmOrganisationSelect treats as
                ' the default root.
                If Me.mintParentOrgID = 0 Then mintParentOrgID = 1
                .OrganisationParentOrgID = mintParentOrgID
                .OrganisationModifiedBy = CInt(VelvidexUser.UserID)
                .OrganisationDisabled = False
            End If

            If .Update(mintOrgID, mbNewOrganisation) Then
                UpdateOrganisationEdit = True
            End If
            If mbNewOrganisation = True Then
                ' Copies the id of the inserted record back, so the caller can read it through
                ' OrgID.
                mintOrgID = .OrganisationId
            End If

        End With

        orgNewOrganisation = Nothing

    End Function
#End Region

#Region " Form Events "
    Private Sub FormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Shows the name the caller preset, which is empty for a new organisation unless one was
        ' supplied.
        txtDescriptive.Text = mstrOrganisation

    End Sub
#End Region

End Class
