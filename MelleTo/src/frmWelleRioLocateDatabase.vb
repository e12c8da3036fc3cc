Imports VB = Microsoft.VisualBasic
Public Class frmWelleRioLocateDatabase
	Inherits System.Windows.Forms.Form
	Private strDatabasePath As String

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

#Region " Form Events "

	Private Sub btnFindDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindDatabase.Click
		Dim dlgFindDatabase As OpenFileDialog = New OpenFileDialog
		dlgFindDatabase.InitialDirectory = "c:\My Documents"
		dlgFindDatabase.Title = " Documents"
		' Only files named welleRio.mdb are offered for selection.
		dlgFindDatabase.Filter = "WelleRio Access Database|welleRio.mdb"
		dlgFindDatabase.FilterIndex = 1
		dlgFindDatabase.RestoreDirectory = True
		If dlgFindDatabase.ShowDialog() = Windows.Forms.DialogResult.OK Then
			Dim strDb As String = dlgFindDatabase.FileName
			If strDb <> "" Then
				strDatabasePath = strDb
				' Keep the previous path so it is restored if saving the configuration fails. The
				' dialog then stays open for another attempt.
				Dim strOldDatabasePath As String = mstrDatabasePath
				mstrDatabasePath = strDatabasePath
				If Not SaveNewConfigParameters() Then
					mstrDatabasePath = strOldDatabasePath
				Else
					Me.Close()
				End If
			Else
				Me.btnCancel.Focus()
			End If
		End If
	End Sub

#End Region

End Class
