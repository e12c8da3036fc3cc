''' <summary>
''' Loads and saves meeting minute records, and the attendee rows linked to them, against either an
''' Access database through OleDb or SQL Server through SqlClient, as chosen by SETTINGS.IsAccessDb.
''' RetrieveRelated reads the minutes rows for one sequence id into a Collection of Minute objects
''' keyed by meeting id, and stamps each one with the database clock at read time. Update takes such
''' a collection back and applies each object's deleted, added or modified flag to a freshly filled
''' DataSet. It refuses the save when a stored row was modified after that stamp, otherwise writes
''' through a command builder, then records one audit trail entry. Deleting a minute also clears its
''' attendee rows, and UpdateAttendeeData makes a meeting's stored attendees match a supplied
''' DataTable.
''' </summary>
Public Class Minutes

    ''' <summary>
    ''' Holds the collection built by the latest RetrieveRelated call. Each call assigns a new
    ''' Collection, so a collection already handed to a caller keeps its contents.
    ''' </summary>
    Private mcol As New Collection

    Public Sub New()
        mcol = New Collection

    End Sub

    Public Function RetrieveRelated(ByVal intReferenceId As Integer) As Collection
        Dim rowData As DataRow
        Dim mt As Minute
        Dim ds As DataSet = New DataSet

        ' On any error, control jumps to ErrorLabel, which ends the function with no Return, so
        ' the caller gets Nothing rather than a partly filled collection.
        On Error GoTo ErrorLabel

        mcol = Nothing

        mcol = New Collection
        ' The extra ServerDateTime column is the database's own clock (Now() on Access, GetDate()
        ' on SQL Server), so the retrieval stamp that Update checks comes from the server rather
        ' than the client.
        Dim strSQL As String = "SELECT *, " & IIf(SETTINGS.IsAccessDb, "Now()", "GetDate()") & " as ServerDateTime " _
                                    & " FROM mtgMeetingMinutes" _
                                    & " WHERE mtgMeetingSequenceId = " & intReferenceId

        RetrieveDataSet(ds, strSQL, "")

        ' With no table returned, an empty collection is returned.
        If ds.Tables.Count > 0 Then
            For Each rowData In ds.Tables(0).Rows
                mt = New Minute

                mt.MeetingSequenceId = rowData("mtgMeetingSequenceId")
                mt.MeetingId = rowData("mtgMeetingId")
                mt.MeetingCode = rowData("mtgMeetingCode").ToString
                ' A null creator id reads as an empty string, which IsNumeric rejects, so it
                ' becomes 0. The same applies to the modified-by id below.
                mt.MeetingMinutesCreatedBy = IIf(IsNumeric(rowData("mtgMeetingMinutesCreatedBy").ToString), rowData("mtgMeetingMinutesCreatedBy").ToString, 0)
                mt.MeetingActualVenue = rowData("mtgMeetingActualVenue").ToString
                mt.MeetingNotes = Trim(rowData("mtgMeetingNotes").ToString)
                ' Null or unparsable dates become Nothing. Update treats Nothing as "no date" and
                ' writes it back as DBNull.
                mt.MeetingDate = IIf(IsDate(rowData("mtgMeetingDate").ToString), rowData("mtgMeetingDate").ToString, Nothing)
                mt.MeetingExpectedStart = IIf(IsDate(rowData("mtgMeetingExpectedStart").ToString), rowData("mtgMeetingExpectedStart").ToString, Nothing)
                mt.MeetingExpectedEnd = IIf(IsDate(rowData("mtgMeetingExpectedEnd").ToString), rowData("mtgMeetingExpectedEnd").ToString, Nothing)
                mt.MeetingActualStart = IIf(IsDate(rowData("mtgMeetingActualStart").ToString), rowData("mtgMeetingActualStart").ToString, Nothing)
                mt.MeetingActualEnd = IIf(IsDate(rowData("mtgMeetingActualEnd").ToString), rowData("mtgMeetingActualEnd").ToString, Nothing)
                mt.RecordRetrievedDate = IIf(IsDate(rowData("ServerDateTime").ToString), rowData("ServerDateTime").ToString, Nothing)
                mt.MeetingModifiedDate = IIf(IsDate(rowData("mtgMeetingModifiedDate").ToString), rowData("mtgMeetingModifiedDate").ToString, Nothing)
                mt.MeetingModifiedBy = IIf(IsNumeric(rowData("mtgMeetingModifiedBy").ToString), rowData("mtgMeetingModifiedBy").ToString, 0)
                ' The meeting id is the collection key. A duplicate id raises an error, which
                ' sends control to ErrorLabel and makes the function return Nothing.
                mcol.Add(mt, mt.MeetingId)
            Next
        End If

        ' The DataSet can be disposed here because each Minute holds its own values rather than
        ' references to rows.
        ds.Dispose()

        Return mcol

ErrorLabel:

    End Function

    ''' <summary>
    ''' Returns True once the adapter update finishes. It returns False (the Boolean default) when
    ''' the concurrency check stops the save, and also on an error, because Return Nothing on a
    ''' Boolean yields False.
    ''' </summary>
    Public Function Update(ByVal intReferenceId As Integer, ByVal Minutes As Collection) As Boolean
        Dim mt As New Minute
        Dim ds As New DataSet
        Dim rowData As DataRow

        Dim blnAdded As Boolean
        ' This value carries across loop iterations and changes only when a matched row has a
        ' valid modified date.
        Dim curDateTime As Date = Nothing
        Dim recUpdateDate As Date = Date.Now
        ' Each processed item overwrites the mode, so the audit entry and the attendee cleanup
        ' reflect the last delete, add or update seen.
        Dim strMode As String = "U"
        Dim intModifiedBy As Integer
        Dim intMeetingId As Integer
        Dim strAuditNotes As String

        On Error GoTo ErrorLabel

        Dim blnSuccessful As Boolean = False
        Dim oleAdapter As OleDb.OleDbDataAdapter
        Dim sqlAdapter As SqlClient.SqlDataAdapter
        Dim cmd As OleDb.OleDbCommandBuilder
        Dim sqlCmd As SqlClient.SqlCommandBuilder
        Dim oleConn As OleDb.OleDbConnection
        Dim sqlConn As SqlClient.SqlConnection

        Dim strSQL As String

        ' to ensure that record retrieved and the one that may be updated later are the same
        RetrieveCurrentServerDateTime()

        ' All stored rows for the sequence are filled so that the command builder can derive
        ' INSERT, UPDATE and DELETE commands from this SELECT. Those update and delete commands
        ' need the table to have a primary key.
        strSQL = "SELECT * FROM mtgMeetingMinutes WHERE mtgMeetingSequenceId = " & intReferenceId

        If SETTINGS.IsAccessDb Then
            oleConn = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            oleAdapter = New OleDb.OleDbDataAdapter(strSQL, oleConn)
            cmd = New OleDb.OleDbCommandBuilder(oleAdapter)

            oleAdapter.Fill(ds)
        Else
            sqlConn = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
            sqlAdapter = New SqlClient.SqlDataAdapter(strSQL, sqlConn)
            sqlCmd = New SqlClient.SqlCommandBuilder(sqlAdapter)

            sqlAdapter.Fill(ds)
        End If

        If ds.Tables.Count > 0 Then

            ' Every item in the collection must be a Minute; any other type raises an error and
            ' the method returns False.
            For Each mt In Minutes

                ' Marking the first live row with the same meeting id as deleted only flags it;
                ' the DELETE is sent later by the adapter update.
                If mt.MeetingDeleted Then
                    For Each rowData In ds.Tables(0).Rows
                        If rowData.RowState <> DataRowState.Deleted Then
                            If rowData("mtgMeetingId") = mt.MeetingId Then
                                strMode = "D"
                                intModifiedBy = mt.MeetingModifiedBy
                                intMeetingId = mt.MeetingId
                                rowData.Delete()
                                Exit For
                            End If
                        End If
                    Next
                End If

                blnAdded = False

                ' A new row stays detached until its fields are filled and it is added further
                ' down. For a modified item, rowData is left pointing at the matching stored row.
                ' When no stored row matches, blnAdded stays False and the item is skipped.
                If mt.MeetingAdded Then
                    rowData = ds.Tables(0).NewRow()
                    blnAdded = True
                    strMode = "A"
                ElseIf mt.MeetingModified Then
                    For Each rowData In ds.Tables(0).Rows
                        If rowData.RowState <> DataRowState.Deleted AndAlso rowData("mtgMeetingId") = mt.MeetingId Then
                            blnAdded = True
                            strMode = "U"
                            Exit For
                        End If
                    Next
                End If

                If blnAdded Then
                    ' code for concurrency control when record was changed in DB after original retrieval
                    If IsDate(rowData("mtgMeetingModifiedDate")) Then
                        curDateTime = rowData("mtgMeetingModifiedDate")
                    End If

                    ' Worked example: retrieved at 10:00:00, stored modified date 10:00:05, so
                    ' DateDiff gives 5 and the save is refused. Nothing is written, including
                    ' changes already staged in the DataSet, and no audit entry is made. A new row
                    ' has no stored date, so the comparison uses the value carried from earlier
                    ' iterations (initially Nothing).
                    Select Case DateDiff(DateInterval.Second, mt.RecordRetrievedDate, curDateTime)
                        Case Is > 0
                            MsgBox("Current record has been modified by another user. Please re-apply changes then re-save record.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                            Exit Function
                    End Select

                    rowData("mtgMeetingSequenceId") = mt.MeetingSequenceId
                    rowData("mtgMeetingId") = mt.MeetingId
                    rowData("mtgMeetingCode") = mt.MeetingCode
                    rowData("mtgMeetingActualVenue") = mt.MeetingActualVenue
                    rowData("mtgMeetingMinutesCreatedBy") = mt.MeetingMinutesCreatedBy
                    ' A Minute date equal to Nothing is stored as DBNull rather than as a minimum
                    ' date.
                    rowData("mtgMeetingDate") = IIf(mt.MeetingDate = Nothing, DBNull.Value, mt.MeetingDate)
                    rowData("mtgMeetingExpectedStart") = IIf(mt.MeetingExpectedStart = Nothing, DBNull.Value, mt.MeetingExpectedStart)
                    rowData("mtgMeetingExpectedEnd") = IIf(mt.MeetingExpectedEnd = Nothing, DBNull.Value, mt.MeetingExpectedEnd)
                    rowData("mtgMeetingActualStart") = IIf(mt.MeetingActualStart = Nothing, DBNull.Value, mt.MeetingActualStart)
                    rowData("mtgMeetingActualEnd") = IIf(mt.MeetingActualEnd = Nothing, DBNull.Value, mt.MeetingActualEnd)
                    ' This changes the caller's Minute object itself. RetrieveRelated trims notes,
                    ' so the single space reads back as an empty string.
                    If SETTINGS.IsAccessDb And mt.MeetingNotes = "" Then mt.MeetingNotes = Space(1)
                    rowData("mtgMeetingNotes") = mt.MeetingNotes
                    ' The same timestamp is stored as the row's modified date and passed to the
                    ' audit trail.
                    recUpdateDate = SETTINGS.ServerDateTime
                    rowData("mtgMeetingModifiedDate") = recUpdateDate
                    rowData("mtgMeetingModifiedBy") = mt.MeetingModifiedBy

                    If mt.MeetingAdded Then
                        ' Only new rows need adding; existing rows were edited in place.
                        ds.Tables(0).Rows.Add(rowData)
                    End If

                    intModifiedBy = mt.MeetingModifiedBy
                    intMeetingId = mt.MeetingId
                    ' For an added record, up to the first 100 characters of the notes go into the
                    ' audit text.
                    strAuditNotes = Left(mt.MeetingNotes, 100)
                End If
            Next

            If SETTINGS.IsAccessDb Then
                ' The adapter sends one command per changed row and opens and closes the
                ' connection itself if it is closed.
                oleAdapter.Update(ds)

                oleConn.Close()
                oleAdapter.Dispose()
                oleAdapter = Nothing
            Else
                sqlAdapter.Update(ds)

                sqlConn.Close()
                sqlAdapter.Dispose()
                sqlAdapter = Nothing
            End If

            blnSuccessful = True
        End If

        ' Attendee rows are removed only for the meeting id recorded last, and only when the last
        ' recorded action was a delete.
        If strMode = "D" Then
            Call RemoveMeetingAttendeeData(intMeetingId)
        End If

        ' record audit trail data here
        Select Case strMode
            Case "A"
                strAuditNotes = "New meeting minutes " & strAuditNotes & " record added."
            Case "U"
                strAuditNotes = "Meeting Minutes record updated."
            Case "D"
                strAuditNotes = "Meeting Minutes record deleted."
        End Select

        ' One audit entry is written per call, however many minutes changed. This also happens
        ' when nothing matched, in which case the mode is "U" and the meeting id is 0.
        UpdateAuditTrail("MTG", intReferenceId, intMeetingId, 0, "mtgMeetingMinutes", strMode, _
                         strAuditNotes, recUpdateDate, intModifiedBy)

        Return blnSuccessful

ErrorLabel:
        Return Nothing
    End Function

    ''' <summary>
    ''' First deletes stored attendees whose id is absent from dtData, then inserts or updates
    ''' attendees whose rows are Added or Modified; other stored rows are left unchanged. A SQL
    ''' Server update failure returns False, and errors on Access are not caught here.
    ''' </summary>
    Public Function UpdateAttendeeData(ByVal intMeetingId As Integer, ByVal intUserID As Integer, ByVal dtData As DataTable) As Boolean
        Dim rowData As DataRow
        Dim dr As DataRow
        Dim blnFound As Boolean

        Dim blnSuccessful As Boolean = False
        Dim oleAdapter As OleDb.OleDbDataAdapter
        Dim sqlAdapter As SqlClient.SqlDataAdapter
        Dim cmd As OleDb.OleDbCommandBuilder
        Dim sqlCmd As SqlClient.SqlCommandBuilder
        Dim oleConn As OleDb.OleDbConnection
        Dim sqlConn As SqlClient.SqlConnection
        Dim ds As New DataSet

        Dim strSQL As String = "SELECT * FROM mtgMeetingAttendee" & _
                            " WHERE mtgMeetingId = " & intMeetingId

        If SETTINGS.IsAccessDb Then
            oleConn = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            oleAdapter = New OleDb.OleDbDataAdapter(strSQL, oleConn)
            cmd = New OleDb.OleDbCommandBuilder(oleAdapter)

            oleAdapter.Fill(ds)
        Else
            sqlConn = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
            sqlAdapter = New SqlClient.SqlDataAdapter(strSQL, sqlConn)
            sqlCmd = New SqlClient.SqlCommandBuilder(sqlAdapter)

            sqlAdapter.Fill(ds)
        End If

        If ds.Tables.Count > 0 Then

            ' First pass: any stored attendee not present in dtData is marked for deletion.
            For Each rowData In ds.Tables(0).Rows
                blnFound = False
                For Each dr In dtData.Rows
                    If rowData("mtgAttendeeId") = dr("mtgAttendeeId") Then
                        blnFound = True
                        Exit For
                    End If
                Next

                If blnFound = False Then
                    rowData.Delete()
                End If
            Next

            For Each dr In dtData.Rows
                blnFound = False
                ' An added attendee who is already stored updates the stored row.
                If dr.RowState = DataRowState.Added Or dr.RowState = DataRowState.Modified Then
                    For Each rowData In ds.Tables(0).Rows
                        If rowData.RowState <> DataRowState.Deleted AndAlso dr("mtgAttendeeId") = rowData("mtgAttendeeId") Then
                            blnFound = True
                            Exit For
                        End If
                    Next
                End If
                ' Example: if attendee 7 is Added and already stored, the stored row is updated;
                ' if attendee 9 is Added and not stored, a new row is created for it.
                If dr.RowState = DataRowState.Added And Not blnFound Then
                    rowData = ds.Tables(0).NewRow()
                    blnFound = True
                End If

                If blnFound Then
                    rowData("mtgMeetingId") = intMeetingId
                    rowData("mtgAttendeeId") = dr("mtgAttendeeId").ToString
                    ' Each flag is normalised to "1" or "0": any value whose text is not exactly
                    ' "1", such as DBNull or "True", is stored as "0".
                    rowData("mtgAttendeeAttended") = IIf(dr("mtgAttendeeAttended").ToString = "1", "1", "0")
                    rowData("mtgAttendeeApologyReceived") = IIf(dr("mtgAttendeeApologyReceived").ToString = "1", "1", "0")
                    rowData("mtgAttendeeAbsent") = IIf(dr("mtgAttendeeAbsent").ToString = "1", "1", "0")
                    rowData("mtgAttendeeCopy") = IIf(dr("mtgAttendeeCopy").ToString = "1", "1", "0")
                    rowData("mtgAttendeeModifiedDate") = SETTINGS.ServerDateTime
                    rowData("mtgAttendeeModifiedBy") = intUserID

                    ' A Detached row is one created just above, so only those are added; matched
                    ' rows are already in the table.
                    If rowData.RowState = DataRowState.Detached Then
                        ds.Tables(0).Rows.Add(rowData)
                    End If
                End If
            Next

            If SETTINGS.IsAccessDb Then
                oleAdapter.Update(ds)

                oleConn.Close()
                oleAdapter.Dispose()
                oleAdapter = Nothing
            Else
                Try
                    ' On SQL Server, an update failure returns False before the connection is
                    ' closed or the adapter disposed.
                    sqlAdapter.Update(ds)
                Catch Exp As Exception
                    Dim exp_Message As String = Exp.Message
                    Return False
                End Try

                sqlConn.Close()
                sqlAdapter.Dispose()
                sqlAdapter = Nothing
            End If

            blnSuccessful = True
        End If

        Return blnSuccessful

    End Function

    ''' <summary>
    ''' A meeting id of 0 (Nothing for Integer) deletes nothing and returns False.
    ''' </summary>
    Private Function RemoveMeetingAttendeeData(ByVal intMeetingID As Integer) As Boolean
        Dim strSQL As String

        If intMeetingID = Nothing Then
            Exit Function
        End If

        strSQL = "DELETE FROM mtgMeetingAttendee" _
                & " WHERE mtgMeetingId = " & intMeetingID

        If Not ExecuteDeleteCommand(strSQL) Then
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs a single statement on a connection of its own. On failure it shows the error text and
    ''' returns False, and the Finally block closes the connection in both cases.
    ''' </summary>
    Private Function ExecuteDeleteCommand(ByVal strSQL As String) As Boolean
        Dim objConnection As OleDb.OleDbConnection
        Dim objCommand As OleDb.OleDbCommand
        Dim sqlConnection As SqlClient.SqlConnection
        Dim sqlCommand As SqlClient.SqlCommand

        If SETTINGS.IsAccessDb Then
            Try
                objConnection = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
                objConnection.Open()
                objCommand = New OleDb.OleDbCommand(strSQL, objConnection)
                objCommand.ExecuteNonQuery()
            Catch
                MsgBox("Error occurred in removing associated benefit measurement details - " & Err.Description, MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                Return False
            Finally
                objConnection.Close()
            End Try
        Else
            Try
                sqlConnection = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
                sqlConnection.Open()
                sqlCommand = New SqlClient.SqlCommand(strSQL, sqlConnection)
                sqlCommand.ExecuteNonQuery()
            Catch
                MsgBox("Error occurred in removing associated benefit measurement details - " & Err.Description, MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                Return False
            Finally
                sqlConnection.Close()
            End Try
        End If

        Return True
    End Function
End Class
