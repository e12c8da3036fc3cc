''' <summary>
''' Lets the user browse for the database file, copies the chosen path into the shared
''' mstrDatabasePath and calls SaveNewConfigParameters. If that returns False, the previous path is
''' restored and the form stays open; otherwise the form closes.
''' </summary>
Public Class frmWelleRioLocateDatabase

    Private strDatabasePath As String

    Private Sub btnFindDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindDatabase.Click

        Dim dlgDatabaseLocation As New OpenFileDialog
        Dim strNewDatabaseLocation As String
        Dim strOldDatabaseLocation As String

        With dlgDatabaseLocation
            .InitialDirectory = "c:\My Documents"
            .Title = " Documents"
            ' The filter lists only files named welleRio.mdb.
            .Filter = "WelleRio Access Database|welleRio.mdb"
            .FilterIndex = 1
            .RestoreDirectory = True
        End With

        If dlgDatabaseLocation.ShowDialog = DialogResult.OK Then
            strNewDatabaseLocation = dlgDatabaseLocation.FileName
            If strNewDatabaseLocation <> "" Then
                strDatabasePath = strNewDatabaseLocation

                ' The old value is kept so that a failed save leaves the shared path unchanged.
                strOldDatabaseLocation = mstrDatabasePath
                mstrDatabasePath = strDatabasePath
                If Not SaveNewConfigParameters() Then
                    mstrDatabasePath = strOldDatabaseLocation
                Else
                    Me.Close()
                End If
            Else
                btnCancel.Focus()
            End If
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' This handler only shows a warning and does not close the form.
        MsgBox("WelleRio could not be started as connection to database has not been initialised.", MsgBoxStyle.Exclamation, mstrMessageCaption)

    End Sub

End Class
