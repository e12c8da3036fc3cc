''' <summary>
''' Copies the entered username and password into the shared mstrUserName and mstrPassword fields,
''' then closes.
''' </summary>
Public Class frmWelleRioLogin

    Private Sub btnOKClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' An empty username keeps the form open, but the password may be left empty.
        If txtUsername.Text = "" Then
            MsgBox("Please enter a username for the application.", MsgBoxStyle.Information, mstrMessageCaption)
            txtUsername.Focus()
            Exit Sub
        Else
            mstrUserName = txtUsername.Text
        End If
        mstrPassword = txtPassword.Text

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Clears both shared fields without closing the form.
        mstrUserName = ""
        mstrPassword = ""

    End Sub

End Class
