''' <summary>
''' Replaces a user's rows in mntUserAccess, using either OleDb or SQL Server classes depending on
''' the flag passed to the constructor. UpdateUserAccessLevels first calls ExecuteDeleteCommand to
''' remove the user's existing rows, then fills an empty, schema-only table and adds one row per
''' incoming level. A command builder then writes those rows back, and an audit-trail entry is
''' recorded. Both methods reassign the same connection variables cnOleDB and cnSQL, so the delete
''' runs and closes its connection before the insert creates a new one.
''' </summary>
Public Class UserLevels

    '*************************************************************************************************
    'NAME:              UserLevels
    'PURPOSE:           Represents UserLevels object in the system
    '                   The UpdateUserAccessLevels() method replaces the access levels held on the
    '                   system for a user
    '*************************************************************************************************

    '*** Constructors
    Public Sub New( _
            ByVal AccessDatabase As Boolean, _
            ByVal ConnectionString As String)

        '*** Create a new instance of this object
        mbAccessDatabase = AccessDatabase
        ' The one connection string serves whichever provider AccessDatabase selects, so its
        ' format must match that provider.
        mstrConn = ConnectionString

    End Sub

    '*** Public Methods
    Public Function UpdateUserAccessLevels(ByVal intUserID As Integer, ByVal dtNewLevels As DataTable) As Boolean

        '*************************************************************************************************
        'NAME:          UpdateUserAccessLevels()
        'PARAMETERS:    Current UserID, new user access levels
        '*************************************************************************************************
        Dim daMaster As System.Data.OleDb.OleDbDataAdapter
        Dim cmbMaster As System.Data.OleDb.OleDbCommandBuilder
        Dim daMasterSQL As System.Data.SqlClient.SqlDataAdapter
        Dim cmbMasterSQL As System.Data.SqlClient.SqlCommandBuilder
        Dim dsMast As New DataSet
        Dim drNewMast As DataRow
        Dim drLevels As DataRow
        Dim strLogItemDescription As String
        Dim strLogAction As String
        Dim strSQL As String
        Dim bDataUpdated As Boolean

        ' A UserID of zero skips all work, and the function returns the default False.
        If intUserID <> 0 Then

            'Remove current access levels before adding the new ones
            strSQL = "DELETE FROM mntUserAccess WHERE mntUserId = " & intUserID
            ' If the delete fails, the function exits returning False, and no rows are inserted
            ' and no audit entry is written.
            If ExecuteDeleteCommand(strSQL) = False Then
                Exit Function
            End If

            'Update the new users user access levels
            strSQL = "SELECT * FROM mntUserAccess WHERE 1=0"

            '*** Retrieve the record to be updated into a recordset
            If mbAccessDatabase = True Then

                cnOleDB = New System.Data.OleDb.OleDbConnection(mstrConn)
                daMaster = New System.Data.OleDb.OleDbDataAdapter(strSQL, cnOleDB)
                cmbMaster = New System.Data.OleDb.OleDbCommandBuilder(daMaster)
                ' Fill opens the closed connection itself and closes it again afterwards.
                daMaster.Fill(dsMast)

            Else

                cnSQL = New System.Data.SqlClient.SqlConnection(mstrConn)
                daMasterSQL = New System.Data.SqlClient.SqlDataAdapter(strSQL, cnSQL)
                cmbMasterSQL = New System.Data.SqlClient.SqlCommandBuilder(daMasterSQL)
                daMasterSQL.Fill(dsMast)

            End If

            If dsMast.Tables.Count > 0 Then

                ' Each input row must supply mntUserAccessType and mntUserAccessItemId. An empty
                ' table inserts nothing, yet the method still returns True and logs the update.
                For Each drLevels In dtNewLevels.Rows
                    drNewMast = Nothing
                    drNewMast = dsMast.Tables(0).NewRow
                    drNewMast.Item("mntUserId") = intUserID
                    drNewMast.Item("mntUserAccessType") = drLevels.Item("mntUserAccessType")
                    drNewMast.Item("mntUserAccessItemId") = drLevels.Item("mntUserAccessItemId")
                    ' The item-table flag and both level columns take the fixed values "Y", 1 and
                    ' 1 for every row, whatever the input holds.
                    drNewMast.Item("mntUserAccessItemTable") = "Y"
                    drNewMast.Item("mntUserAccessLevel") = 1
                    drNewMast.Item("mntUserAccessLevelAll") = 1
                    dsMast.Tables(0).Rows.Add(drNewMast)
                Next

                If mbAccessDatabase = True Then
                    ' Update sends one builder-generated INSERT for each row added above.
                    daMaster.Update(dsMast)
                    cnOleDB.Close()
                    daMaster.Dispose()
                    daMaster = Nothing
                Else

                    daMasterSQL.Update(dsMast)
                    cnSQL.Close()
                    daMasterSQL.Dispose()
                    daMasterSQL = Nothing
                End If

            End If

            ' The result is True whenever this point is reached, including when Fill returned no
            ' table.
            bDataUpdated = True

            dsMast.Dispose()
            dsMast = Nothing

            strLogItemDescription = "User Access Level details updaded"
            strLogAction = "U"


            ' Val turns the current user id text into a number, so "42" gives 42 and non-numeric
            ' text gives 0.
            UpdateAuditTrail("MNT", intUserID, 0, 0, "mntUserAccess", strLogAction, strLogItemDescription, Val(mstrCurrentUserId))
        End If

        Return bDataUpdated
    End Function

    ''' <summary>
    ''' Runs one non-query statement on a new connection for the selected provider and returns True.
    ''' On any exception, it shows the error description in a message box and returns False.
    ''' </summary>
    Private Function ExecuteDeleteCommand(ByVal strSQL As String) As Boolean

        Dim cmdCommand As System.Data.OleDb.OleDbCommand
        Dim cmdCommandSQL As System.Data.SqlClient.SqlCommand

        If mbAccessDatabase = True Then

            Try
                cnOleDB = New System.Data.OleDb.OleDbConnection(mstrConn)
                cnOleDB.Open()
                cmdCommand = New System.Data.OleDb.OleDbCommand(strSQL, cnOleDB)

                cmdCommand.ExecuteNonQuery()

            Catch
                MsgBox("Error occurred in removing user access details - " & Err.Description, MsgBoxStyle.Critical, mstrMessageCaption)
                Return False
            Finally
                ' Finally closes the connection on both paths, including after the Catch block has
                ' chosen to return False.
                cnOleDB.Close()
            End Try

        Else
            Try
                cnSQL = New System.Data.SqlClient.SqlConnection(mstrConn)
                cnSQL.Open()
                cmdCommandSQL = New System.Data.SqlClient.SqlCommand(strSQL, cnSQL)

                cmdCommandSQL.ExecuteNonQuery()

            Catch
                MsgBox("Error occurred in removing user access details - " & Err.Description, MsgBoxStyle.Critical, mstrMessageCaption)
                Return False
            Finally
                cnSQL.Close()
            End Try
        End If

        Return True

    End Function
End Class
