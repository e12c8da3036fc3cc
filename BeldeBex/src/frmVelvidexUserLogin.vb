' Collects a username and password, storing both in mstrCurrentUserName and mstrCurrentPassword
' before closing on OK; Cancel closes without setting them.
Option Strict On
Option Explicit On

Public Class frmVelvidexUserLogin
    Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
		
		'Add any initialization after the InitializeComponent() call
		
	End Sub

    Private Sub btnOKClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' An empty username keeps the dialog open, but an empty password is accepted.
        If txtUsername.Text = "" Then
            MsgBox("Please enter a username for the application.", MsgBoxStyle.Information, mstrMessageCaption)
            txtUsername.Focus()
            Exit Sub
        Else
            mstrCurrentUserName = txtUsername.Text
            mstrCurrentPassword = txtPassword.Text
            Me.Close()
        End If
    End Sub

    Private Sub btnCancelClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
