' Loads the documents attached to one meeting sequence into a Collection of Document objects keyed
' by document id, and later saves the caller's changes back to mtgMeetingDocument. RetrieveRelated
' stamps each Document with the database time read in the same query. Update reloads the same rows
' and applies deletions, additions and edits according to each Document's flags. It refuses the
' save if an edited row changed after it was read, then pushes all changes in one adapter Update
' and writes a single audit entry.
Imports System.Windows.Forms

Public Class Documents

	''' <summary>
	''' Replaced with a new Collection on each RetrieveRelated call, so a collection returned
	''' earlier is not cleared by a later call.
	''' </summary>
	Private mcol As New Collection

    Public Sub New()
        mcol = New Collection
    End Sub

    ''' <summary>
    ''' Returns the Documents for meeting sequence intReferenceId, or Nothing if any step fails,
    ''' since the handler exits without setting a value.
    ''' </summary>
    Public Function RetrieveRelated(ByVal intReferenceId As Integer, Optional ByVal SQLWhereClause As String = "") As Collection

        Dim mobjDocument As Document
        Dim mDS As New DataSet
        Dim mDR As DataRow
        Dim strSQL As String

        On Error GoTo ErrorHandler
        mcol = Nothing
        mcol = New Collection

        ' The clock is selected with the rows (Now() on Access, GetDate() on SQL Server), so
        ' RecordRetrievedDate comes from the database rather than the client.
        strSQL = "SELECT *, " & IIf(SETTINGS.IsAccessDb, "Now()", "GetDate()") & " as ServerDateTime " & _
        " FROM mtgMeetingDocument WHERE mtgMeetingSequenceId = " & intReferenceId

        RetrieveDataSet(mDS, strSQL, "")

        If mDS.Tables.Count > 0 Then
            For Each mDR In mDS.Tables(0).Rows
                mobjDocument = New Document
                mobjDocument.MeetingSequenceId = CInt(mDR.Item("mtgMeetingSequenceId"))
                ' A null or empty mtgMeetingId loads as 0; IIf evaluates both branches, which does
                ' no harm here because each only reads the row.
                mobjDocument.MeetingId = IIf(mDR.Item("mtgMeetingId") IsNot DBNull.Value And mDR.Item("mtgMeetingId").ToString.Length > 0, mDR.Item("mtgMeetingId"), 0)
                mobjDocument.DocumentId = CInt(mDR.Item("mtgDocumentId"))
                mobjDocument.DocumentDesc = mDR.Item("mtgDocumentDesc").ToString
                mobjDocument.DocumentName = mDR.Item("mtgDocumentName").ToString
                mobjDocument.DocumentPath = Trim(mDR.Item("mtgDocumentPath").ToString)
                mobjDocument.DocumentVersion = mDR.Item("mtgDocumentVersion").ToString
                ' Null columns give an empty string, which fails IsNumeric and IsDate, so ids fall
                ' back to 0 and dates to Date.MinValue; a value such as "12" converts to 12.
                mobjDocument.DocumentAuthor = IIf(IsNumeric(mDR.Item("mtgDocumentAuthor").ToString), mDR.Item("mtgDocumentAuthor").ToString, 0)
                mobjDocument.DocumentDateAdded = IIf(IsDate(mDR.Item("mtgDocumentDateAdded").ToString) = True, mDR.Item("mtgDocumentDateAdded").ToString, Date.MinValue)
                mobjDocument.DocumentDate = IIf(IsDate(mDR.Item("mtgDocumentDate").ToString) = True, mDR.Item("mtgDocumentDate").ToString, Date.MinValue)
                mobjDocument.RecordRetrievedDate = IIf(IsDate(mDR.Item("ServerDateTime").ToString) = True, mDR.Item("ServerDateTime").ToString, Date.MinValue)
                mobjDocument.DocumentModifiedDate = IIf(IsDate(mDR.Item("mtgDocumentModifiedDate").ToString) = True, mDR.Item("mtgDocumentModifiedDate").ToString, Date.MinValue)
                mobjDocument.DocumentModifiedBy = IIf(IsNumeric(mDR.Item("mtgDocumentModifiedBy").ToString), mDR.Item("mtgDocumentModifiedBy").ToString, 0)
                ' Collection.Add raises an error for a key already present, so two rows with the
                ' same mtgDocumentId send control to ErrorHandler.
                mcol.Add(mobjDocument, CStr(mobjDocument.DocumentId))
            Next
        End If

        mDS.Dispose()
        Return mcol

ErrorHandler:
        Exit Function

    End Function
    ''' <summary>
    ''' Saves the flagged Documents for meeting sequence intReferenceId and returns True once the
    ''' adapter update finishes. A concurrency conflict or an Access update failure returns False
    ''' before the audit entry is written.
    ''' </summary>
    Public Function Update(ByVal intReferenceId As Integer, ByVal Documents As Collection) As Boolean

		Dim objAccessConn As OleDb.OleDbConnection
		Dim objSqlConn As SqlClient.SqlConnection
		Dim objAccessDA As OleDb.OleDbDataAdapter
		Dim objSqlDA As SqlClient.SqlDataAdapter
		Dim objDocument As New Document
        Dim mDS As New DataSet
        Dim strSQL As String
        Dim datUpdatedModificationDate As Date
        Dim datNewModificationDate As Date
        Dim intPKeyId As Integer
        Dim intModifiedBy As Integer
        Dim blnUpdate As Boolean
		Dim dRow As DataRow
		Dim strActionText As String
        Dim strActionType As String
        strActionType = "U"

		' The audit time stays on the client clock until a row is written with
		' SETTINGS.ServerDateTime.
		datUpdatedModificationDate = Date.MinValue
		datNewModificationDate = Date.Now
		Update = False

        RetrieveCurrentServerDateTime()

        strSQL = "SELECT * FROM mtgMeetingDocument WHERE mtgMeetingSequenceId = " & CStr(intReferenceId)

        If SETTINGS.IsAccessDb Then

            objAccessConn = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            objAccessDA = New OleDb.OleDbDataAdapter(strSQL, objAccessConn)
            ' Creating the builder attaches INSERT, UPDATE and DELETE commands generated from this
            ' SELECT to the adapter, and the Update call at the end relies on them.
            Dim objCB As New OleDb.OleDbCommandBuilder(objAccessDA)

            objAccessDA.Fill(mDS)
        Else

            objSqlConn = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
            objSqlDA = New SqlClient.SqlDataAdapter(strSQL, objSqlConn)
            Dim objCB As New SqlClient.SqlCommandBuilder(objSqlDA)

            objSqlDA.Fill(mDS)
        End If

        If mDS.Tables.Count > 0 Then
            For Each objDocument In Documents

                If objDocument.DocumentDeleted Then
                    For Each dRow In mDS.Tables(0).Rows
                        ' Reading Item on a row already marked deleted raises an error, so such
                        ' rows are skipped.
                        If dRow.RowState <> DataRowState.Deleted Then
                            If dRow.Item("mtgDocumentId") = objDocument.DocumentId Then
                                strActionType = "D"
                                intModifiedBy = objDocument.DocumentModifiedBy
                                intPKeyId = objDocument.DocumentId
                                dRow.Delete()
                                Exit For
                            End If
                        End If
                    Next
                End If

                blnUpdate = False

                ' An added document gets a new row even if it was also flagged deleted. A modified
                ' one that matches no row leaves blnUpdate False and is skipped.
                If objDocument.DocumentAdded Then
                    dRow = mDS.Tables(0).NewRow
                    blnUpdate = True
                    strActionType = "A"
                ElseIf objDocument.DocumentModified Then
                    For Each dRow In mDS.Tables(0).Rows
                        If dRow.RowState <> DataRowState.Deleted Then
                            If dRow.Item("mtgDocumentId") = objDocument.DocumentId Then
                                blnUpdate = True
                                Exit For
                            End If
                        End If
                    Next
                End If

                If blnUpdate Then
                    datUpdatedModificationDate = Date.MinValue
                    If IsDate(dRow.Item("mtgDocumentModifiedDate")) Then
                        datUpdatedModificationDate = dRow.Item("mtgDocumentModifiedDate")
                    End If

                    ' Example: a record read at 10:00:00 whose stored date is 10:00:05 gives 5
                    ' seconds, so the save stops with nothing written, because the adapter Update
                    ' below has not run yet. A new row has no stored date, so MinValue passes.
                    If DateDiff(DateInterval.Second, objDocument.RecordRetrievedDate, datUpdatedModificationDate) > 0 Then
                        MsgBox("Current record has been modified by another user. Please re-apply changes then re-save record.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                        Exit Function
                    End If

                    If SETTINGS.IsAccessDb Then
                        If objDocument.DocumentPath = "" Then
                            ' objDocument refers to the caller's Document, so the caller's copy
                            ' gets the space too.
                            objDocument.DocumentPath = Space(1)
                        End If
                    End If

                    dRow.Item("mtgMeetingSequenceId") = objDocument.MeetingSequenceId
                    dRow.Item("mtgMeetingId") = objDocument.MeetingId
                    dRow.Item("mtgDocumentId") = objDocument.DocumentId
                    dRow.Item("mtgDocumentName") = objDocument.DocumentName
                    dRow.Item("mtgDocumentPath") = objDocument.DocumentPath
                    dRow.Item("mtgDocumentDesc") = objDocument.DocumentDesc
                    dRow.Item("mtgDocumentAuthor") = objDocument.DocumentAuthor
                    dRow.Item("mtgDocumentVersion") = objDocument.DocumentVersion
                    ' Date.MinValue is stored as DBNull, reversing the fallback in
                    ' RetrieveRelated.
                    dRow.Item("mtgDocumentDateAdded") = IIf(objDocument.DocumentDateAdded = Date.MinValue, System.DBNull.Value, objDocument.DocumentDateAdded)
                    dRow.Item("mtgDocumentDate") = IIf(objDocument.DocumentDate = Date.MinValue, System.DBNull.Value, objDocument.DocumentDate)
                    datNewModificationDate = SETTINGS.ServerDateTime
                    dRow.Item("mtgDocumentModifiedDate") = datNewModificationDate
                    dRow.Item("mtgDocumentModifiedBy") = objDocument.DocumentModifiedBy

                    'Audit Trail record
                    intModifiedBy = objDocument.DocumentModifiedBy
                    ' These values are overwritten for each written document, so the one audit
                    ' entry after the loop carries the key and name of the last one.
                    intPKeyId = objDocument.DocumentId
                    strActionText = objDocument.DocumentName

                    ' Edited rows already belong to the table; only a new row must be appended,
                    ' after its columns are set.
                    If objDocument.DocumentAdded Then mDS.Tables(0).Rows.Add(dRow)

                End If
            Next

            If SETTINGS.IsAccessDb Then
                Try
                    ' One call runs the generated DELETE, INSERT and UPDATE commands for every
                    ' changed row.
                    objAccessDA.Update(mDS)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    objAccessConn.Close()
                    objAccessDA.Dispose()
                    Exit Function
                End Try
                objAccessConn.Close()
                objAccessDA.Dispose()
                objAccessDA = Nothing
            Else

                ' On SQL Server an exception here is not caught in this method and reaches the
                ' caller.
                objSqlDA.Update(mDS)
                objSqlConn.Close()

                objSqlDA.Dispose()
                objSqlDA = Nothing
            End If

            Update = True
        End If

		' Maps the last action type to the audit text; only additions include the document name.
		Select Case strActionType
			Case "A" : strActionText = "New document " & strActionText & " record added."
			Case "U" : strActionText = "Document record updated."
			Case "D" : strActionText = "Document record deleted."
		End Select

        UpdateAuditTrail("MTG", intReferenceId, intPKeyId, 0, "mtgMeetingDocument", strActionType, strActionText, datNewModificationDate, intModifiedBy)

    End Function

End Class
