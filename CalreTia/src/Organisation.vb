' Loads, saves and deletes one row of the orgOrganisation table, against Access through OleDb or
' SQL Server through SqlClient, as SETTINGS.IsAccessDb selects at each call. Retrieve copies a row
' into the private fields, callers change them through the properties, and Update or Add writes
' them back through a data adapter whose commands come from a command builder, then logs an audit
' entry. Remove deletes the organisation together with its meeting records inside one transaction.
' Database choice and connection string come from SETTINGS, which the two-argument constructor
' sets up through Setup.UseDatabase.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class Organisation

    ''' <summary>
    ''' Sets nothing; Retrieve, Update and Remove then use whatever SETTINGS already holds.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>The form the main program uses: names the database for this and later calls, which all read SETTINGS.</summary>
    Public Sub New(ByVal bAccessDatabase As Boolean, ByVal strConn As String)
        Setup.UseDatabase(bAccessDatabase, strConn)
    End Sub
    ''' <summary>
    ''' Key of the loaded row; Retrieve sets it, and an insert through Update sets it from the new
    ''' row. Update of an existing row uses its intRefNumber argument, not this field.
    ''' </summary>
    Private mintOrganisationId As Integer
    Private mstrOrganisationName As String
    Private mstrOrganisationCode As String
    Private mstrOrganisationNotes As String
    Private mbOrganisationDisabled As Boolean
    ''' <summary>
    ''' Retrieve stores 0 here when the column is null or not numeric, and Update writes the value
    ''' back as it is, 0 included.
    ''' </summary>
    Private mintOrgParentOrgID As Integer

    ''' <summary>
    ''' Filled only by Retrieve or a caller; Update stamps the row with SETTINGS.ServerDateTime but
    ''' does not copy that time into this field.
    ''' </summary>
    Private mdatOrganisationModifiedDate As Date
    ''' <summary>
    ''' Written to orgModifiedBy by Update and passed as the acting user to the audit trail, so set
    ''' it before calling Update or Add.
    ''' </summary>
    Private mintOrganisationModifiedBy As Integer

#Region "Properties"
    Public Property OrganisationId() As Integer
        Get
            Return mintOrganisationId
        End Get
        Set(ByVal Value As Integer)
            mintOrganisationId = Value
        End Set
    End Property

    Public Property OrganisationName() As String
        Get
            Return mstrOrganisationName
        End Get
        Set(ByVal Value As String)
            mstrOrganisationName = Value
        End Set
    End Property

    Public Property OrganisationCode() As String
        Get
            Return mstrOrganisationCode
        End Get
        Set(ByVal Value As String)
            mstrOrganisationCode = Value
        End Set
    End Property

    Public Property OrganisationDisabled() As Boolean
        Get
            Return mbOrganisationDisabled
        End Get
        Set(ByVal Value As Boolean)
            mbOrganisationDisabled = Value
        End Set
    End Property

    Public Property OrganisationNotes() As String
        Get
            Return mstrOrganisationNotes
        End Get
        Set(ByVal Value As String)
            mstrOrganisationNotes = Value
        End Set
    End Property

    Public Property OrganisationParentOrgID() As Integer
        Get
            Return mintOrgParentOrgID
        End Get
        Set(ByVal Value As Integer)
            mintOrgParentOrgID = Value
        End Set
    End Property

    Public Property OrganisationModifiedDate() As Date
        Get
            Return mdatOrganisationModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatOrganisationModifiedDate = Value
        End Set
    End Property

    Public Property OrganisationModifiedBy() As Integer
        Get
            Return mintOrganisationModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintOrganisationModifiedBy = Value
        End Set
    End Property
#End Region

#Region "Retrieve"

    ''' <summary>
    ''' Loads the organisation with the given ID into the fields and returns True, or returns False
    ''' when no row matches or an error is trapped.
    ''' </summary>
    Public Function Retrieve(ByVal intRefNumber As Integer, Optional ByVal bRetrieveChildren As Boolean = False) As Boolean

        ' Any runtime error jumps to ErrorTrap, which returns False after ExceptionHandler runs;
        ' fields copied before the error keep their new values.
        On Error GoTo ErrorTrap
        Dim dsOrganisation As New DataSet
        Dim strSQL As String
        Retrieve = False

        ' Retrieve the details of the requested item
        strSQL = "SELECT * " & _
                    "FROM orgOrganisation  WHERE orgOrganisationId = " & intRefNumber
        ' The table name passed here is the one the lookups below use.
        RetrieveDataSet(dsOrganisation, strSQL, "orgOrganisation")

        ' Both counts are checked so that a failed or empty fill leaves the fields untouched and
        ' returns False; only the first row is read.
        If dsOrganisation.Tables.Count > 0 Then
            If dsOrganisation.Tables("orgOrganisation").Rows.Count > 0 Then
                With dsOrganisation.Tables("orgOrganisation").Rows(0)

                    mintOrganisationId = .Item("orgOrganisationId")
                    mstrOrganisationName = .Item("orgOrganisationName").ToString
                    mstrOrganisationCode = .Item("orgOrganisationCode").ToString
                    ' Works on the text form, so a null column becomes empty text and fails
                    ' IsNumeric: null gives 0, a stored 12 gives 12.
                    mintOrgParentOrgID = IIf(IsNumeric(.Item("orgParentOrgID").ToString), .Item("orgParentOrgID").ToString, 0)
                    ' Only a stored value equal to 1 sets the flag; 0 clears it.
                    mbOrganisationDisabled = IIf(.Item("orgDisabled") = 1, True, False)
                    ' Not trimmed, so under Access the single space Update stores for empty notes
                    ' comes back as one space.
                    mstrOrganisationNotes = .Item("orgOrganisationNotes").ToString
                    ' Text that is not a date gives Nothing, which as a Date is the type's
                    ' default, 1 January of year 1.
                    mdatOrganisationModifiedDate = IIf(IsDate(.Item("orgModifiedDate").ToString), .Item("orgModifiedDate").ToString, Nothing)
                    mintOrganisationModifiedBy = IIf(IsNumeric(.Item("orgModifiedBy").ToString), .Item("orgModifiedBy").ToString, 0)

                End With
                Retrieve = True
            End If
        End If
        dsOrganisation.Dispose()
        dsOrganisation = Nothing
        Exit Function

ErrorTrap:
        Retrieve = False
        ExceptionHandler()
    End Function
#End Region

#Region "UPDATE"

    ''' <summary>
    ''' Writes the fields to the database and returns True on success: with bNewItem a row is
    ''' inserted and its new key stored in the ID field, otherwise the row with intRefNumber is
    ''' updated. Returns False when that row is not found or on any trapped error.
    ''' </summary>
    Public Function Update(ByVal intRefNumber As Integer, Optional ByVal bNewItem As Boolean = False) As Boolean

        On Error GoTo ErrorTrap
        Dim dcCommandBuilder As OleDbCommandBuilder
        Dim scSCommandBuilder As SqlCommandBuilder
        Dim dsOrganisation As New DataSet
        Dim drRow As DataRow
        Dim strSQL As String
        Dim strAuditDetail As String
        Dim strAuditType As String
        Dim oleDbConn As OleDbConnection
        Dim sqlConn As SqlConnection
        Dim oleDbAdap As OleDbDataAdapter
        Dim sqlAdap As SqlDataAdapter
        Update = False

        ' Refreshes SETTINGS.ServerDateTime, which is stamped into orgModifiedDate below.
        RetrieveCurrentServerDateTime()

        ' An update needs a real ID: 0 without bNewItem returns False before any database work.
        If intRefNumber = 0 And Not bNewItem Then
            Exit Function
        End If

        ' For a new item the condition 1=0 returns no rows but still gives the table's columns, so
        ' NewRow below gets the right layout and the builder can derive an INSERT.
        strSQL = IIf(bNewItem = True, "SELECT * FROM orgOrganisation WHERE 1=0", _
                            "SELECT * FROM orgOrganisation p WHERE p.orgOrganisationId = " & _
                                        intRefNumber)
        ' The command builder must be created on the adapter before its Update call, which uses it
        ' to produce INSERT and UPDATE statements from this SELECT.
        If SETTINGS.IsAccessDb Then
            oleDbConn = New OleDbConnection(SETTINGS.DbConnStr)
            oleDbAdap = New OleDbDataAdapter(strSQL, oleDbConn)
            dcCommandBuilder = New OleDbCommandBuilder(oleDbAdap)
            oleDbAdap.Fill(dsOrganisation, "orgOrganisation")
        Else
            sqlConn = New SqlConnection(SETTINGS.DbConnStr)
            sqlAdap = New SqlDataAdapter(strSQL, sqlConn)
            scSCommandBuilder = New SqlCommandBuilder(sqlAdap)
            sqlAdap.Fill(dsOrganisation, "orgOrganisation")
        End If


        If dsOrganisation.Tables.Count > 0 Then
            'There should either be no records, in which case we  create
            'a new one or 1, in which case we update the current item
            If bNewItem Then
                ' The new row is added empty and filled by the block below, so for a new item
                ' Rows(0) is this row.
                drRow = dsOrganisation.Tables("orgOrganisation").NewRow
                dsOrganisation.Tables("orgOrganisation").Rows.Add(drRow)
            End If

            If dsOrganisation.Tables("orgOrganisation").Rows.Count > 0 Then
                With dsOrganisation.Tables("orgOrganisation").Rows(0)
                    .Item("orgOrganisationName") = mstrOrganisationName
                    .Item("orgOrganisationCode") = mstrOrganisationCode
                    .Item("orgDisabled") = mbOrganisationDisabled
                    .Item("orgParentOrgID") = mintOrgParentOrgID

                    ' Under Access an empty notes string is replaced by one space before it is
                    ' stored; this also changes the field, so OrganisationNotes reads one space
                    ' after the call.
                    If SETTINGS.IsAccessDb Then
                        If mstrOrganisationNotes = "" Then
                            mstrOrganisationNotes = Space(1)
                        End If
                    End If
                    .Item("orgOrganisationNotes") = mstrOrganisationNotes

                    ' The row gets the server time fetched at the start, not the local clock.
                    .Item("orgModifiedDate") = SETTINGS.ServerDateTime
                    .Item("orgModifiedBy") = mintOrganisationModifiedBy

                End With

                ' For inserts a RowUpdated handler is attached, which the adapter raises after
                ' sending the row; the new key is read from the row straight after Update.
                If SETTINGS.IsAccessDb Then
                    If bNewItem Then
                        AddHandler oleDbAdap.RowUpdated, AddressOf OnRowUpdatedOleDBMainKey
                    End If
                    oleDbAdap.Update(dsOrganisation, "orgOrganisation")
                    oleDbConn.Close()
                    oleDbAdap.Dispose()
                    oleDbAdap = Nothing
                Else
                    If bNewItem Then
                        AddHandler sqlAdap.RowUpdated, AddressOf OnRowUpdatedSQLMainKey
                    End If
                    sqlAdap.Update(dsOrganisation, "orgOrganisation")
                    sqlConn.Close()
                    sqlAdap.Dispose()
                    sqlAdap = Nothing
                End If

                ' The key is copied into intRefNumber too, so the audit entry names the new
                ' organisation: Add calls Update(0, True), the database assigns, say, 57, and the
                ' audit is logged against 57 rather than 0.
                If bNewItem Then
                    mintOrganisationId = dsOrganisation.Tables(0).Rows(0).Item("orgOrganisationId")
                    intRefNumber = mintOrganisationId
                End If
                Update = True
            End If
        End If

        ' A marks a creation and U a change; the entry is written only when Update succeeded, with
        ' the local time Date.Now and the user from OrganisationModifiedBy.
        strAuditDetail = IIf(bNewItem, "New Organisation created", "Organisation details updaded")
        strAuditType = IIf(bNewItem, "A", "U")
        If Update Then
            UpdateAuditTrail("ORG", intRefNumber, 0, 0, "orgOrganisation", strAuditType, strAuditDetail, Date.Now, mintOrganisationModifiedBy)
        End If

        dsOrganisation.Dispose()
        dsOrganisation = Nothing
        Exit Function

ErrorTrap:
        Update = False
        ExceptionHandler()
    End Function

    ''' <summary>
    ''' Inserts the current field values as a new organisation and returns its ID, or 0 when Update
    ''' fails, since the result keeps its Integer default.
    ''' </summary>
    Public Function Add() As Integer
        If Update(0, True) Then
            Add = mintOrganisationId
        End If
    End Function

#End Region

    ''' <summary>
    ''' Deletes the organisation and every meeting record filed at level ORG under its ID in one
    ''' transaction, then writes a D audit entry for intUser. An ID of 0 returns at once with no
    ''' audit; errors roll back and are rethrown.
    ''' </summary>
    Public Sub Remove(ByVal intOrgId As Integer, ByVal intUser As Integer)

        If intOrgId = 0 Then
            Exit Sub
        End If

        Dim oleDbCon As OleDbConnection
        Dim oleDbTran As OleDbTransaction
        Dim oleDbCmd As OleDbCommand

        Dim sqlConn As SqlConnection
        Dim sqlTran As SqlTransaction
        Dim sqlCmd As SqlCommand

        ' Both branches delete in the same order: action updates, actions, attendees, minutes,
        ' documents, meeting sequences, then the organisation. Action updates and attendees are
        ' found only by joining through actions and minutes, and every meeting table through
        ' mtgMeetingSequence, so each delete must run before the rows it joins through are gone.
        Try

            ' The Access branch uses delete table.* with parenthesised nested joins; the SQL
            ' Server branch does the same deletes in T-SQL form.
            If SETTINGS.IsAccessDb Then
                oleDbCon = New OleDbConnection(SETTINGS.DbConnStr)
                oleDbCon.Open()
                oleDbTran = oleDbCon.BeginTransaction()
                oleDbCmd = New OleDbCommand()
                oleDbCmd.Connection = oleDbCon
                oleDbCmd.Transaction = oleDbTran
                oleDbCmd.CommandType = CommandType.Text

                'Meeting tables
                oleDbCmd.CommandText = "delete mtgMeetingActionUpdate.* from mtgMeetingActionUpdate " & _
                    "inner join (mtgMeetingAction inner join mtgMeetingSequence on mtgMeetingAction.mtgMeetingSequenceId = " & _
                    "mtgMeetingSequence.mtgMeetingSequenceId) on mtgMeetingAction.mtgActionId = " & _
                    "mtgMeetingActionUpdate.mtgActionId " & _
                    "where mtgMeetingSequence.mtgMeetingLevel = 'ORG' and mtgMeetingSequence.mtgMeetingLevelId = " & intOrgId.ToString
                oleDbCmd.ExecuteNonQuery()
                oleDbCmd.CommandText = "delete mtgMeetingAction.* from mtgMeetingAction inner join mtgMeetingSequence " & _
                    "on mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId " & _
                    "where mtgMeetingSequence.mtgMeetingLevel = 'ORG' and mtgMeetingSequence.mtgMeetingLevelId = " & intOrgId.ToString
                oleDbCmd.ExecuteNonQuery()
                oleDbCmd.CommandText = "delete mtgMeetingAttendee.* from mtgMeetingAttendee inner join " & _
                    "(mtgMeetingMinutes inner join mtgMeetingSequence on mtgMeetingMinutes.mtgMeetingSequenceId = " & _
                    "mtgMeetingSequence.mtgMeetingSequenceId) on mtgMeetingMinutes.mtgMeetingId = mtgMeetingAttendee.mtgMeetingId " & _
                    "where mtgMeetingSequence.mtgMeetingLevel = 'ORG' and mtgMeetingSequence.mtgMeetingLevelId = " & intOrgId.ToString
                oleDbCmd.ExecuteNonQuery()
                oleDbCmd.CommandText = "delete mtgMeetingMinutes.* from mtgMeetingMinutes " & _
                    "inner join mtgMeetingSequence on mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId" & _
                    " where mtgMeetingSequence.mtgMeetingLevel = 'ORG' and mtgMeetingSequence.mtgMeetingLevelId = " & intOrgId.ToString
                oleDbCmd.ExecuteNonQuery()
                oleDbCmd.CommandText = "delete mtgMeetingDocument.* from mtgMeetingDocument inner join mtgMeetingSequence " & _
                    "on mtgMeetingDocument.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId " & _
                    "where mtgMeetingSequence.mtgMeetingLevel = 'ORG' and mtgMeetingSequence.mtgMeetingLevelId = " & intOrgId.ToString
                oleDbCmd.ExecuteNonQuery()
                oleDbCmd.CommandText = "delete mtgMeetingSequence.* from mtgMeetingSequence " & _
                    "where mtgMeetingSequence.mtgMeetingLevel = 'ORG' and mtgMeetingSequence.mtgMeetingLevelId = " & intOrgId.ToString
                oleDbCmd.ExecuteNonQuery()

                ' Delete Organisation
                oleDbCmd.CommandText = "delete orgOrganisation.* from orgOrganisation where orgOrganisation.orgOrganisationId = " & intOrgId.ToString
                ' Deleted last, after its meeting rows; other rows referring to this ID, such as
                ' organisations naming it as parent, are left as they are.
                oleDbCmd.ExecuteNonQuery()

                ' Commit runs only after the last delete, so nothing is kept unless every delete
                ' succeeded.
                oleDbTran.Commit()
            Else
                sqlConn = New SqlConnection(SETTINGS.DbConnStr)
                sqlConn.Open()
                sqlTran = sqlConn.BeginTransaction()
                sqlCmd = New SqlCommand()
                sqlCmd.Connection = sqlConn
                sqlCmd.Transaction = sqlTran
                sqlCmd.CommandType = CommandType.Text

                'Meeting tables
                sqlCmd.CommandText = "delete mtgMeetingActionUpdate from mtgMeetingActionUpdate " & _
                    "inner join mtgMeetingAction on (mtgMeetingAction.mtgActionId = mtgMeetingActionUpdate.mtgActionId) " & _
                    "inner join mtgMeetingSequence on (mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                    "where mtgMeetingLevel = 'ORG' and mtgMeetingLevelId = " & intOrgId.ToString
                sqlCmd.ExecuteNonQuery()
                sqlCmd.CommandText = "delete mtgMeetingAction from mtgMeetingAction " & _
                    "inner join mtgMeetingSequence on (mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                    "where mtgMeetingLevel = 'ORG' and mtgMeetingLevelId = " & intOrgId.ToString
                sqlCmd.ExecuteNonQuery()
                sqlCmd.CommandText = "delete mtgMeetingAttendee from mtgMeetingAttendee " & _
                    "inner join mtgMeetingMinutes on (mtgMeetingMinutes.mtgMeetingId = mtgMeetingAttendee.mtgMeetingId) " & _
                    "inner join mtgMeetingSequence on (mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                    "where mtgMeetingLevel = 'ORG' and mtgMeetingLevelId = " & intOrgId.ToString
                sqlCmd.ExecuteNonQuery()
                sqlCmd.CommandText = "delete mtgMeetingMinutes from mtgMeetingMinutes " & _
                    "inner join mtgMeetingSequence on (mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                    "where mtgMeetingLevel = 'ORG' and mtgMeetingLevelId = " & intOrgId.ToString
                sqlCmd.ExecuteNonQuery()
                sqlCmd.CommandText = "delete mtgMeetingDocument from mtgMeetingDocument " & _
                    "inner join mtgMeetingSequence on (mtgMeetingDocument.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                    "where mtgMeetingLevel = 'ORG' and mtgMeetingLevelId = " & intOrgId.ToString
                sqlCmd.ExecuteNonQuery()
                sqlCmd.CommandText = "delete mtgMeetingSequence from mtgMeetingSequence " & _
                    "where mtgMeetingLevel = 'ORG' and mtgMeetingLevelId = " & intOrgId.ToString
                sqlCmd.ExecuteNonQuery()

                ' Delete Organisation
                sqlCmd.CommandText = "delete orgOrganisation from orgOrganisation where orgOrganisationId = " & intOrgId.ToString
                sqlCmd.ExecuteNonQuery()

                sqlTran.Commit()
            End If
        Catch ex As Exception
            ' The transaction variables stay Nothing if the failure came before BeginTransaction,
            ' such as a failed Open, so rollback runs only when one exists; Throw then rethrows
            ' the original exception.
            If SETTINGS.IsAccessDb Then
                If oleDbTran IsNot Nothing Then oleDbTran.Rollback()
            Else
                If sqlTran IsNot Nothing Then sqlTran.Rollback()
            End If
            Throw
        Finally
            ' Closes the connection whether the deletes committed or failed.
            If SETTINGS.IsAccessDb Then
                If oleDbCon IsNot Nothing AndAlso oleDbCon.State = ConnectionState.Open Then
                    oleDbCon.Close()
                End If
            Else
                If sqlConn IsNot Nothing AndAlso sqlConn.State = ConnectionState.Open Then
                    sqlConn.Close()
                End If
            End If
        End Try
        ' Reached only when the Try block completed, because the Catch rethrows; this write is
        ' outside the transaction.
        UpdateAuditTrail("ORG", intOrgId, 0, 0, "orgOrganisation", "D", "Organisation deleted.", Date.Now, intUser)

    End Sub

End Class
