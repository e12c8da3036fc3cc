' Collects a licence key typed across five text boxes, checks it, and saves it. While the user
' types, the text-change handler keeps OK enabled only at the full 22 characters and moves focus
' to the next box once a box is full. On OK, the candidate key goes into shared Velvidex state and
' is checked by VelvidexUtilities. Only a key that passes is written to the mntConfiguration
' table. Success sets mbNewLicenceEntered and closes the form.
Imports System.Security.Principal
Imports System.Data.SqlClient
Imports CalreTia

Public Class frmWelleRioLicenceEntry
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Repeats the 22-character length test, because the OK button can be clicked only while it is
    ''' enabled, and disabling it here keeps it off until the text changes.
    ''' </summary>
    Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oDataHandler As DataHandler
        Dim sNewLicenceKey As String
        Dim strOldLicenceKey As String

        sNewLicenceKey = txtLicense1.Text & txtLicense2.Text & txtLicense3.Text & txtLicense4.Text & txtLicense5.Text

        'Check first that the license details are a valid length
        If Len(sNewLicenceKey) <> 22 Then
            btnOK.Enabled = False
            Exit Sub
        End If

        ' The candidate key is placed in Velvidex.mstrLicenceKey before the check; the old key is
        ' kept to restore if the check fails.
        strOldLicenceKey = Velvidex.mstrLicenceKey
        Velvidex.mstrLicenceKey = sNewLicenceKey
        'Check that the license key is valid
        Call VelvidexUtilities.CheckLicenceDetails()

        ' CheckLicenceDetails reports through the shared mbLicenceFailure flag rather than a
        ' return value, so the flag is read straight after the call.
        If Velvidex.mbLicenceFailure Then
            Velvidex.mstrLicenceKey = strOldLicenceKey
            MsgBox("Invalid license key entered.", MsgBoxStyle.Critical, "WelleRio")
            Exit Sub
        End If

        oDataHandler = New DataHandler(Velvidex.mbAccessDatabase, Velvidex.mstrConn)
        'Update the system property with the new license key
        If oDataHandler.UpdateDatabaseField("mntConfiguration", "mntLicenceKey", "", sNewLicenceKey) = True Then
            ' Sets the shared flag so other code can tell a new key was accepted.
            Velvidex.mbNewLicenceEntered = True
            Velvidex.mstrLicenceKey = sNewLicenceKey
            Me.Close()
            Exit Sub
        Else
            MsgBox("An error has occurred in updating the license key entered.", MsgBoxStyle.Critical, "WelleRio")
        End If

    End Sub


    Private Sub txtLicenseTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicense1.TextChanged, txtLicense2.TextChanged, txtLicense3.TextChanged, txtLicense4.TextChanged, txtLicense5.TextChanged
        Dim sLicenseDetails As String
        Dim sCallingControl As String

        sLicenseDetails = txtLicense1.Text & txtLicense2.Text & txtLicense3.Text & txtLicense4.Text & txtLicense5.Text

        ' Only the total is checked, not the length of each box; for example 2+5+5+5 in the first
        ' four boxes leaves 5 for the fifth.
        If Len(sLicenseDetails) = 22 Then
            btnOK.Enabled = True
        Else
            btnOK.Enabled = False
        End If

        ' All five boxes share this handler, so the sender's name decides which box gets focus
        ' next.
        sCallingControl = CType(sender, TextBox).Name

        Select Case sCallingControl
            Case "txtLicense1"
                If Len(txtLicense1.Text) = 2 Then
                    txtLicense2.Focus()
                End If
            Case "txtLicense2"
                If Len(txtLicense2.Text) = 5 Then
                    txtLicense3.Focus()
                End If
            Case "txtLicense3"
                If Len(txtLicense3.Text) = 5 Then
                    txtLicense4.Focus()
                End If
            Case "txtLicense4"
                If Len(txtLicense4.Text) = 5 Then
                    txtLicense5.Focus()
                End If
            ' The last box has no next box, so focus stays where it is.
            Case "txtLicense5"
        End Select


    End Sub


#End Region

End Class
