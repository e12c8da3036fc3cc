''' <summary>
''' Lets a user request and enter an activation key. On load the contact, email and notice fields
''' are filled from shared user and mail settings. The send handler builds an HTML-tagged request
''' from the form's fields and the machine name and passes it to SendMail with the shared mail
''' server settings. The activate handler first checks that a licence period can be read from the
''' key. Only then does it record activation with UpdateActivateParam(1), show the company, start
''' date and version read from the key, and close the form.
''' </summary>
Public Class frmMinITActivate

    Private Sub frmMinITActivate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Registration details the program holds: the user and the mail settings from mntParams
        txtContact.Text = IIf(mstrUserName <> "", mstrUserName, Environment.UserName)
        txtEmail.Text = mstrMailUser
        lblMailTo.Text = "Activation requests are sent to " & mstrMailTo

    End Sub

    Private Sub btnSendRequest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendRequest.Click

        Dim strBody As String

        strBody = "<p>welleRio activation request</p>" _
            & "<p>Company: " & txtCompany.Text & "<br>" _
            & "User: " & txtContact.Text & "<br>" _
            & "Email: " & txtEmail.Text & "<br>" _
            & "Computer: " & Environment.MachineName & "</p>"

        ' Only SendMail's Boolean result picks the message, so a failure shows the generic
        ' mail-settings advice whatever the cause.
        If SendMail(mbMailSSL, mstrMailUser, mstrMailPWD, mbMailAuth, mstrMailServer, txtEmail.Text, mstrMailTo, "", "welleRio activation request", strBody, Nothing) Then
            MsgBox("Activation request sent.", MsgBoxStyle.Information, mstrMessageCaption)
        Else
            MsgBox("Activation request could not be sent. Please check the mail settings.", MsgBoxStyle.Exclamation, mstrMessageCaption)
        End If

    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click

        ' Trimming first means a key of only spaces counts as empty, so no licence routine is
        ' called for it.
        Dim strKey As String = Trim(txtActivationKey.Text)

        If strKey = "" Then
            MsgBox("Please enter an activation key.", MsgBoxStyle.Information, mstrMessageCaption)
            txtActivationKey.Focus()
            Exit Sub
        End If

        'A key is valid when the licence routines can read a licence period from it
        If modCryptography.GetLicencePeriod(strKey) <= 0 Then
            MsgBox("Invalid activation key entered.", MsgBoxStyle.Exclamation, mstrMessageCaption)
            txtActivationKey.Focus()
            Exit Sub
        End If

        ' Only the flag value 1 is passed, not the key, so this handler itself keeps nothing of
        ' the key beyond the message below.
        UpdateActivateParam(1)

        MsgBox("welleRio has been activated." & vbCrLf & vbCrLf _
            & "Company: " & modCryptography.aGetLicenceCompany(strKey) & vbCrLf _
            & "Start: " & Format(modCryptography.GetLicenceStart(strKey), "dd/MM/yyyy") & vbCrLf _
            & "Version: " & modCryptography.GetLicenceVersion(strKey), MsgBoxStyle.Information, mstrMessageCaption)

        Me.Close()

    End Sub

End Class
