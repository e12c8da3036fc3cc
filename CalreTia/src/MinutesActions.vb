Imports CalreTia.MinutesFollowUp

Public Class MinutesActions

    Dim mcol As New Collection

    Public Sub New()
        mcol = New Collection
    End Sub

    Public Function RetrieveRelated(ByVal intReferenceId As Integer) As Collection

        ' purpose : to retrieve the action detail for the current record
        ' accepts : referenceId - used to filter recordset
        ' modification history :                                                
        ' 28/05/03 ~ creat.               

        Dim objMinutesAction As MinutesAction
        Dim ds As New DataSet
        Dim col As Collection

        Dim rst As DataRow
        Dim sql As String

        On Error GoTo bad_exit

        mcol = Nothing
        mcol = New Collection

        '20030513 - added servertime function
        sql = "SELECT *, " & IIf(SETTINGS.IsAccessDb, _
            "Now()", "GetDate()") & " as ServerDateTime "
        sql = sql & " FROM mtgMeetingAction WHERE mtgMeetingSequenceId = " & intReferenceId

        '20071108 - added ORDER BY statement to sort in natural order
        sql = sql & " ORDER BY mtgActionCode"

        '20060919 - added call to new subroutine
        RetrieveDataSet(ds, sql)
        If ds.Tables.Count > 0 Then

            For Each rst In ds.Tables(0).Rows
                objMinutesAction = New MinutesAction
                '20030513 - re-aligned field names 
                With objMinutesAction
                    .MeetingSequenceId = rst("mtgMeetingSequenceId")
                    .ActionId = rst("mtgActionId")
                    .MeetingId = rst("mtgMeetingId")
                    .ActionCode = rst("mtgActionCode").ToString()
                    '20100202 - 4.0.3 - Trim MOM Details as users may be entering spaces in front of lines which breaks MS Word indentation 
                    .ActionDetails = Trim(rst("mtgActionDetails").ToString())
                    .ActionPriority = rst("mtgActionPriority").ToString()
                    .ActionStatus = rst("mtgActionStatus").ToString()
                    ' IIf evaluates both branches. An owner that is not numeric, including an
                    ' empty field, becomes 0.
                    .ActionOwner = IIf(IsNumeric(rst("mtgActionOwner").ToString()), _
                                   rst("mtgActionOwner").ToString, 0)

                    '20050120 - added (removed error trapping from creation of dates)
                    .ActionDate = IIf(IsDate(rst("mtgActionDate").ToString), _
                                 rst("mtgActionDate").ToString, _
                                 DateTime.MinValue)
                    .ActionTargetDate = IIf(IsDate(rst("mtgActionTargetDate").ToString), _
                                 rst("mtgActionTargetDate").ToString, _
                                 DateTime.MinValue)
                    .ActionActualDate = IIf(IsDate(rst("mtgActionActualDate").ToString), _
                                 rst("mtgActionActualDate").ToString, _
                                 DateTime.MinValue)
                    .RecordRetrievedDate = IIf(IsDate(rst("ServerDateTime").ToString), _
                                rst("ServerDateTime").ToString, _
                                DateTime.MinValue)
                    .ActionModifiedDate = IIf(IsDate(rst("mtgActionModifiedDate").ToString), _
                                rst("mtgActionModifiedDate").ToString, _
                                DateTime.MinValue)
                    .ActionModifiedBy = IIf(IsNumeric(rst("mtgActionModifiedBy").ToString()), _
                                        rst("mtgActionModifiedBy").ToString, 0)

                End With

                ' The key is ActionId. A duplicate ActionId raises an error, and the function goes
                ' to bad_exit.
                mcol.Add(objMinutesAction, objMinutesAction.ActionId)

            Next

        End If
        ds.Dispose()

        'reorder collection based on Action Code property
        Dim arrActions(mcol.Count - 1) As Object

        Dim i As Integer = 0
        For Each objMinutesAction In mcol
            arrActions(i) = objMinutesAction
            i += 1
        Next

        ' The final order comes from ActionComparer, not from the SQL ORDER BY.
        System.Array.Sort(arrActions, New ActionComparer())


        ' A Collection cannot be sorted in place, so it is rebuilt from the sorted array with the
        ' same keys.
        mcol = Nothing
        mcol = New Collection

        For Each objMinutesAction In arrActions
            mcol.Add(objMinutesAction, objMinutesAction.ActionId)
        Next

        Return mcol


bad_exit:
        MsgBox("Error occurred in retrieving meeting actions - " _
              & Err.Description, MsgBoxStyle.Critical, SETTINGS.MsgCaption)
        col = New Collection
        Return col

    End Function


    Public Function Update(ByVal intReferenceId As Integer, ByVal Actions As Collection) As Boolean

        'purpose : to add new or update existing minutes meeting actions
        'returns : true on successful updates
        ' because of the disconnected recordset environment can only return 
        ' a value once we have attempted to update the recordset
        'modification history :                                                
        ' 17/05/2002 ~ 2.1.1 ~ Ensure auditing occurs for each action log update       
        'remove autonumber from md3 actions           
        'add ability to accept multiple actions updates for each mtg action log                     


        Dim rstMeetingActions As DataRow
        Dim dsMeetingActions As New DataSet
        Dim cnn As OleDb.OleDbConnection
        Dim cb As OleDb.OleDbCommandBuilder
        Dim rstData As OleDb.OleDbDataAdapter
        Dim cnnSQL As Data.SqlClient.SqlConnection
        Dim cbSQL As Data.SqlClient.SqlCommandBuilder
        Dim rstDataSQL As Data.SqlClient.SqlDataAdapter
        Dim strSQL As String
        Dim strSequence As String
        Dim intRecordId As Integer
        Dim datModified As Date = Nothing
        ' If no action is written, the audit trail gets this client-side time instead of a server
        ' time.
        Dim datServerDateTime As Date = Date.Now
        Dim bolNewRow As Boolean
        Dim strAction As String = "U" 'default
        Dim intModifiedBy As Integer
        Dim strAuditTrail As String
        Dim bolUpdateSuccess As Boolean = False
        Dim objMinutesAction As MinutesAction = New MinutesAction
        Dim colAudit As New Collection
        Dim arrAudit As Object()

        On Error GoTo bad_exit

        RetrieveCurrentServerDateTime()


        strSQL = "SELECT * FROM mtgMeetingAction WHERE mtgMeetingSequenceId = " & intReferenceId
        If SETTINGS.IsAccessDb Then

            '20100329 - 4.0.5 - employ consistent connection string
            cnn = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            rstData = New OleDb.OleDbDataAdapter(strSQL, cnn)
            cb = New OleDb.OleDbCommandBuilder(rstData)
            rstData.Fill(dsMeetingActions)

        Else

            '20100329 - 4.0.5 - employ consistent connection string
            cnnSQL = New Data.SqlClient.SqlConnection(SETTINGS.DbConnStr)
            rstDataSQL = New Data.SqlClient.SqlDataAdapter(strSQL, cnnSQL)
            cbSQL = New Data.SqlClient.SqlCommandBuilder(rstDataSQL)
            rstDataSQL.Fill(dsMeetingActions)

        End If

        If dsMeetingActions.Tables.Count > 0 Then

            For Each objMinutesAction In Actions


                If objMinutesAction.ActionDeleted Then
                    'remove record from disconnected recordset
                    For Each rstMeetingActions In dsMeetingActions.Tables(0).Rows
                        ' Reading a field of a row already marked Deleted raises an error in
                        ' ADO.NET, so such rows are skipped before mtgActionId is compared.
                        If rstMeetingActions.RowState = DataRowState.Deleted Then GoTo resume_next
                        If rstMeetingActions("mtgActionId") = objMinutesAction.ActionId Then

                            strAction = "D"
                            intModifiedBy = objMinutesAction.ActionModifiedBy
                            intRecordId = objMinutesAction.ActionId
                            rstMeetingActions.Delete()
                            colAudit.Add(New Object() {strAction, intRecordId, "", intModifiedBy})

                            Exit For
                        End If
resume_next:
                    Next
                End If
                bolNewRow = False

                If objMinutesAction.ActionAdded Then
                    ' The new row stays detached until Rows.Add below. Its modified date is
                    ' DBNull, so the check at the top of the next block does not change
                    ' datModified.
                    rstMeetingActions = dsMeetingActions.Tables(0).NewRow()
                    bolNewRow = True
                    'default action 
                    strAction = "A"

                ElseIf objMinutesAction.ActionModified Then
                    strAction = "U"
                    For Each rstMeetingActions In dsMeetingActions.Tables(0).Rows
                        If rstMeetingActions.RowState <> DataRowState.Deleted AndAlso _
                            rstMeetingActions("mtgActionId") = objMinutesAction.ActionId Then
                            ' The flag marks that a live row with this ActionId was found and must
                            ' be written. If no row matches, the modified action is skipped
                            ' without notice.
                            bolNewRow = True
                            Exit For

                        End If
                    Next
                End If

                If bolNewRow Then

                    'check if record modified by another user 
                    'prior to attempting update
                    '20030521 - moved up outside insert if statement
                    '20031027 - added check for field empty
                    If IsDate(rstMeetingActions("mtgActionModifiedDate")) Then
                        datModified = rstMeetingActions("mtgActionModifiedDate")
                    End If

                    ' A positive difference means the stored row was saved after this action was
                    ' loaded. For example, loaded at 10:00:00 and modified at 10:00:05 gives 5, so
                    ' the save stops. A row with an empty modified date keeps datModified at its
                    ' earlier value.
                    If DateDiff(DateInterval.Second, _
                        objMinutesAction.RecordRetrievedDate, _
                        datModified) > 0 Then

                        MsgBox("Current record has been modified by another user. " _
                              & "Please re-apply changes then re-save record.", MsgBoxStyle.Critical, _
                              SETTINGS.MsgCaption)
                        ' Returning here skips the adapter Update and the audit trail, so no
                        ' change in the collection is saved, including ones handled earlier in the
                        ' loop.
                        Return bolUpdateSuccess

                    End If

                    With objMinutesAction

                        rstMeetingActions("mtgMeetingSequenceId") = .MeetingSequenceId
                        rstMeetingActions("mtgActionId") = .ActionId
                        rstMeetingActions("mtgMeetingId") = .MeetingId
                        rstMeetingActions("mtgActionCode") = .ActionCode
                        '20040617 - added check for empty string from word initialisation
                        'workaround that inserts space in place of null string
                        If SETTINGS.IsAccessDb And .ActionDetails = "" Then
                            .ActionDetails = Space(1)
                        End If
                        rstMeetingActions("mtgActionDetails") = .ActionDetails
                        rstMeetingActions("mtgActionPriority") = .ActionPriority
                        rstMeetingActions("mtgActionStatus") = .ActionStatus
                        rstMeetingActions("mtgActionOwner") = .ActionOwner

                        ' A Date compared to Nothing is tested against 01/01/0001, the
                        ' DateTime.MinValue that RetrieveRelated stores for empty dates, so those
                        ' dates are written back as DBNull.
                        rstMeetingActions("mtgActionDate") = IIf(.ActionDate = Nothing, DBNull.Value, .ActionDate)
                        rstMeetingActions("mtgActionTargetDate") = IIf(.ActionTargetDate = Nothing, DBNull.Value, .ActionTargetDate)
                        rstMeetingActions("mtgActionActualDate") = IIf(.ActionActualDate = Nothing, DBNull.Value, .ActionActualDate)

                        '20100329 - 4.0.5 - employ dedicated timestamp for action control fields
                        datServerDateTime = SETTINGS.ServerDateTime
                        ' Every written row gets the same mtgActionModifiedDate value, which is
                        ' also passed to the audit trail.
                        rstMeetingActions("mtgActionModifiedDate") = datServerDateTime
                        rstMeetingActions("mtgActionModifiedBy") = .ActionModifiedBy

                        '20040414 - added new action additions to disconnected recordset
                        If objMinutesAction.ActionAdded Then
                            dsMeetingActions.Tables(0).Rows.Add(rstMeetingActions)
                        End If

                        intModifiedBy = .ActionModifiedBy
                        intRecordId = .ActionId
                        ' The audit text holds at most the first 100 characters of the details.
                        strAuditTrail = Left(.ActionDetails, 100)
                        colAudit.Add(New Object() {strAction, intRecordId, strAuditTrail, intModifiedBy})

                    End With

                End If
            Next


            ' One Update call sends all deletes, inserts and updates built above, with commands
            ' made by the command builder from the SELECT * query.
            If SETTINGS.IsAccessDb Then

                rstData.Update(dsMeetingActions)
                cnn.Close()
                rstData.Dispose()
                rstData = Nothing

            Else
                rstDataSQL.Update(dsMeetingActions)
                cnnSQL.Close()
                rstDataSQL.Dispose()
                rstDataSQL = Nothing


            End If


            'sql action has been performed
            'return true on completion
            bolUpdateSuccess = True

        End If

        'update audit trail                                      

        For Each arrAudit In colAudit
            strAction = arrAudit(0)
            intRecordId = arrAudit(1)
            strAuditTrail = arrAudit(2)
            intModifiedBy = arrAudit(3)

        Select Case strAction

            Case "A"
                strAuditTrail = "New Meeting Action " & strAuditTrail & " record added."
            Case "U"
                strAuditTrail = "Meeting Actions record updated."
            Case "D"
                strAuditTrail = "Meeting Actions record deleted."

        End Select

        '20030519 - re-aligned items
        '20040414 - added intRecordId to audit trail call
        UpdateAuditTrail("MTG", intReferenceId, intRecordId, 0, _
                         "mtgMeetingActions", strAction, strAuditTrail, _
                         datServerDateTime, intModifiedBy)
        Next

        Return bolUpdateSuccess


bad_exit:

        ' Nothing converted to Boolean is False.
        Return Nothing

    End Function

    '20061002 - added new subroutine to handle update of action update records
    Public Function UpdateActionUpdateData(ByVal intActionId As Integer, _
                            ByVal intSequenceId As Integer, _
                           ByVal intUserID As Integer, _
                           ByVal dtData As DataTable) As Boolean

        'purpose : to add new or update existing 
        '          action update information to the mtgMeetingActionUpdate table
        'accepts : info relating to the record(s) to be updated,
        'returns : true on successful updates
        ' because of the disconnected recordset environment can only return 
        ' a value once we have attempted to update the recordset
        'modification history :                                                
        ' 02/10/02 ~ creat.               

        Dim rstActionUpdate As DataRow
        Dim rstData As DataRow
        Dim ds As New DataSet
        Dim cnn As OleDb.OleDbConnection
        Dim cb As OleDb.OleDbCommandBuilder

        Dim cnnSQL As Data.SqlClient.SqlConnection
        Dim cbSQL As Data.SqlClient.SqlCommandBuilder
        Dim rstDataSQL As Data.SqlClient.SqlDataAdapter

        Dim rstDataOle As OleDb.OleDbDataAdapter
        Dim strSQL As String
        Dim intRecordId As Integer
        Dim datModified As Date
        Dim strStatusText As String
        Dim bolNewRow As Boolean
        Dim bolUpdateSuccess As Boolean = False
        Dim strIssueLogText As String

        On Error GoTo bad_exit

        strSQL = "SELECT * FROM mtgMeetingActionUpdate WHERE mtgActionId = " & intActionId
        If SETTINGS.IsAccessDb Then

            '20100329 - 4.0.5 - employ consistent connection string
            cnn = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            rstDataOle = New OleDb.OleDbDataAdapter(strSQL, cnn)
            cb = New OleDb.OleDbCommandBuilder(rstDataOle)
            rstDataOle.Fill(ds)

        Else
            '20100329 - 4.0.5 - employ consistent connection string
            cnnSQL = New Data.SqlClient.SqlConnection(SETTINGS.DbConnStr)
            rstDataSQL = New Data.SqlClient.SqlDataAdapter(strSQL, cnnSQL)
            cbSQL = New Data.SqlClient.SqlCommandBuilder(rstDataSQL)
            rstDataSQL.Fill(ds)

        End If

        If ds.Tables.Count > 0 Then

            'remove records not present in DT
            For Each rstActionUpdate In ds.Tables(0).Rows
                bolNewRow = False

                For Each rstData In dtData.Rows
                    ' Any row of dtData that the database rows do not match is deleted from the
                    ' database. A dtData row in Deleted state cannot be read here; reading one
                    ' raises an error and the function returns False.
                    If rstActionUpdate("mtgActionUpdateId") = rstData("mtgActionUpdateId") Then
                        bolNewRow = True
                        Exit For
                    End If

                Next

                If bolNewRow = False Then
                    rstActionUpdate.Delete()
                End If

            Next
            '20091013 - 4.1.0 - added ability to capture information from disconnected dataset DT rows
            'to populate disconnected recordset ds 
            For Each rstData In dtData.Rows

                bolNewRow = False

                ' Only Added and Modified rows of dtData are handled here. Unchanged rows are
                ' neither written nor deleted.
                If rstData.RowState = DataRowState.Added Then
                    rstActionUpdate = ds.Tables(0).NewRow()
                    bolNewRow = True
                    '20100107 - write only added records with dates to the database
                    If IsDBNull(rstData("mtgActionUpdateDate")) Then
                        bolNewRow = False
                    End If

                ElseIf rstData.RowState = DataRowState.Modified Then
                    For Each rstActionUpdate In ds.Tables(0).Rows
                        ''20091013 - 4.1.0 - changed test condition to capture autoincrement Ids
                        If rstActionUpdate.RowState <> DataRowState.Deleted AndAlso _
                            rstData("mtgActionUpdateId") = rstActionUpdate("mtgActionUpdateId") Then
                            bolNewRow = True
                            Exit For

                        End If
                    Next
                End If

                If bolNewRow Then

                    Dim intId As Integer = 0
                    If Not IsDBNull(rstData("mtgActionUpdateId")) Then
                        ' A null id is stored as 0. Val reads the leading number of the value's
                        ' text.
                        intId = Val(rstData("mtgActionUpdateId"))
                    End If

                    Dim datActionUpdate As Date = Date.MinValue
                    ' A modified row with an empty or invalid date gets Date.MinValue.
                    If Not IsDBNull(rstData("mtgActionUpdateDate")) AndAlso IsDate(rstData("mtgActionUpdateDate")) Then
                        datActionUpdate = rstData("mtgActionUpdateDate")
                    End If

                    'assign details in local variable as may be altered for Access
                    '6/11/03; change as new option can clear white space 
                    'on updating access db if there is nothing in field
                    rstActionUpdate("mtgActionId") = intActionId
                    ' Update rows are always stored with mtgMeetingId 0. The action is identified
                    ' by mtgActionId and mtgMeetingSequenceId.
                    rstActionUpdate("mtgMeetingId") = 0
                    rstActionUpdate("mtgMeetingSequenceId") = intSequenceId
                    rstActionUpdate("mtgActionUpdateId") = intId
                    rstActionUpdate("mtgActionUpdateDate") = datActionUpdate
                    strStatusText = rstData("mtgActionUpdateDetails").ToString()
                    ' Access only: empty status text is written as one space.
                    If strStatusText = "" And SETTINGS.IsAccessDb Then
                        strStatusText = Space(1)
                    End If
                    rstActionUpdate("mtgActionUpdateDetails") = strStatusText

                    rstActionUpdate("mtgActionUpdateModifiedDate") = SETTINGS.ServerDateTime
                    rstActionUpdate("mtgActionUpdateModifiedBy") = intUserID

                    ' Only rows built with NewRow are attached. Modified rows are already in the
                    ' table.
                    If rstData.RowState = DataRowState.Added Then
                        ds.Tables(0).Rows.Add(rstActionUpdate)
                    End If

                End If

            Next


            If SETTINGS.IsAccessDb Then
                rstDataOle.Update(ds)
                cnn.Close()
                rstDataOle.Dispose()
                rstDataOle = Nothing
            Else
                rstDataSQL.Update(ds)
                cnnSQL.Close()
                rstDataSQL.Dispose()
                rstDataSQL = Nothing
            End If


            'sql action has been performed
            'return true 
            bolUpdateSuccess = True

        End If

        Return bolUpdateSuccess

bad_exit:
        'if errors; return false anyway
        Return False
    End Function


    '20060919 - added new subroutine to delete action update records
    Private Function RemoveActionUpdateData(ByVal intActionID As Integer) As Boolean

        'purpose : to remove the action update records of an action
        'accepts : action id
        'modification history :                                                
        ' 19/09/2006 - creat.               

        Dim strSQL As String


        ' An action id of 0 means nothing is deleted, and the function returns its default of
        ' False.
        If intActionID = 0 Then
            'do nothing
            Exit Function
        End If
        '20070227 - added mtg criteria
        '20070313 - 3.6.7 - further correct Where syntax to have Where keyword 
        strSQL = "DELETE FROM mtgMeetingActionUpdate WHERE mtgActionId = " & intActionID

        ' A failed delete is reported in a message box inside ExecuteDeleteCommand.
        If Not ExecuteDeleteCommand(strSQL) Then
            Return False
        Else
            Return True

        End If




    End Function

    Private Function ExecuteDeleteCommand(ByVal strSQL As String) As Boolean

        Dim cnn As OleDb.OleDbConnection
        Dim cmd As OleDb.OleDbCommand
        Dim cnnSQL As System.Data.SqlClient.SqlConnection
        Dim cmdSQL As System.Data.SqlClient.SqlCommand

        'action sql statement
        If SETTINGS.IsAccessDb Then

            Try
                '20100329 - 4.0.5 - employ consistent connection string
                cnn = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
                cnn.Open()
                cmd = New OleDb.OleDbCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            Catch
                MsgBox("Error occurred in removing associated benefit measurement details - " _
                      & Err.Description, MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                Return False
            Finally
                cnn.Close()
            End Try


        Else
            'ie SQLServer
            Try
                '20100329 - 4.0.5 - employ consistent connection string
                cnnSQL = New System.Data.SqlClient.SqlConnection(SETTINGS.DbConnStr)
                cnnSQL.Open()
                cmdSQL = New System.Data.SqlClient.SqlCommand(strSQL, cnnSQL)
                cmdSQL.ExecuteNonQuery()
            Catch
                MsgBox("Error occurred in removing associated benefit measurement details - " _
                      & Err.Description, MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                Return False
            Finally
                cnnSQL.Close()
            End Try

        End If

        Return True


    End Function

End Class
