' Holds one meeting-minutes record as plain get/set properties, and deletes a meeting sequence
' together with its dependent rows on either of two database back ends. Remove checks
' SETTINGS.IsAccessDb to choose OLE DB or SqlClient. It then runs six delete statements in
' child-to-parent order on one connection inside one transaction, and commits. On any failure it
' rolls back and rethrows. Only after a successful commit does it call UpdateAuditTrail with a "D"
' entry. Remove reads only its two arguments, never the properties, so a Minute instance need not
' be loaded before calling it.
Imports System.Data
Imports System.Data.OleDb
Public Class Minute

#Region "Properties"

    ''' <summary>
    ''' Backing fields for the properties below. No property validates or converts, so until
    ''' assigned, strings stay Nothing, integers 0 and dates Date.MinValue.
    ''' </summary>
    Private mintMeetingSequenceId As Integer
    Private mintMeetingId As Integer
    Private mstrMeetingCode As String
    Private mstrMeetingActualVenue As String
    Private mstrMeetingNotes As String
    Private mintMeetingMinutesCreatedBy As Integer
    Private mdatMeetingDate As Date
    Private mdatMeetingExpectedStart As Date
    Private mdatMeetingExpectedEnd As Date
    Private mdatMeetingActualStart As Date
    Private mdatMeetingActualEnd As Date
    Private mdatRecordRetrievedDate As Date
    Private mdatMeetingModifiedDate As Date
    Private mintMeetingModifiedBy As Integer
    ''' <summary>
    ''' Three independent flags. No code in this class sets or reads them, so their values are
    ''' whatever the caller assigns.
    ''' </summary>
    Private mbMeetingDeleted As Boolean
    Private mbMeetingAdded As Boolean
    Private mbMeetingModified As Boolean

    Public Property MeetingDeleted() As Boolean
        Get
            Return mbMeetingDeleted
        End Get
        Set(ByVal Value As Boolean)
            mbMeetingDeleted = Value
        End Set
    End Property

    Public Property MeetingAdded() As Boolean
        Get
            Return mbMeetingAdded
        End Get
        Set(ByVal Value As Boolean)
            mbMeetingAdded = Value
        End Set
    End Property

    Public Property MeetingModified() As Boolean
        Get
            Return mbMeetingModified
        End Get
        Set(ByVal Value As Boolean)
            mbMeetingModified = Value
        End Set
    End Property

    ''' <summary>
    ''' The id passed to Remove is matched against the mtgMeetingSequenceId column this property
    ''' appears to mirror. Remove takes it as an argument rather than reading this property, so
    ''' callers must pass it explicitly.
    ''' </summary>
    Public Property MeetingSequenceId() As Integer
        Get
            Return mintMeetingSequenceId
        End Get
        Set(ByVal Value As Integer)
            mintMeetingSequenceId = Value
        End Set
    End Property

    Public Property MeetingId() As Integer
        Get
            Return mintMeetingId
        End Get
        Set(ByVal Value As Integer)
            mintMeetingId = Value
        End Set
    End Property

    Public Property MeetingCode() As String
        Get
            Return mstrMeetingCode
        End Get
        Set(ByVal Value As String)
            mstrMeetingCode = Value
        End Set
    End Property

    Public Property MeetingActualVenue() As String
        Get
            Return mstrMeetingActualVenue
        End Get
        Set(ByVal Value As String)
            mstrMeetingActualVenue = Value
        End Set
    End Property

    Public Property MeetingNotes() As String
        Get
            Return mstrMeetingNotes
        End Get
        Set(ByVal Value As String)
            mstrMeetingNotes = Value
        End Set
    End Property

    Public Property MeetingMinutesCreatedBy() As Integer
        Get
            Return mintMeetingMinutesCreatedBy
        End Get
        Set(ByVal Value As Integer)
            mintMeetingMinutesCreatedBy = Value
        End Set
    End Property

    Public Property MeetingDate() As Date
        Get
            Return mdatMeetingDate
        End Get
        Set(ByVal Value As Date)
            mdatMeetingDate = Value
        End Set
    End Property

    Public Property MeetingExpectedStart() As Date
        Get
            Return mdatMeetingExpectedStart
        End Get
        Set(ByVal Value As Date)
            mdatMeetingExpectedStart = Value
        End Set
    End Property

    Public Property MeetingExpectedEnd() As Date
        Get
            Return mdatMeetingExpectedEnd
        End Get
        Set(ByVal Value As Date)
            mdatMeetingExpectedEnd = Value
        End Set
    End Property

    Public Property MeetingActualStart() As Date
        Get
            Return mdatMeetingActualStart
        End Get
        Set(ByVal Value As Date)
            mdatMeetingActualStart = Value
        End Set
    End Property

    Public Property MeetingActualEnd() As Date
        Get
            Return mdatMeetingActualEnd
        End Get
        Set(ByVal Value As Date)
            mdatMeetingActualEnd = Value
        End Set
    End Property

    Public Property RecordRetrievedDate() As Date
        Get
            Return mdatRecordRetrievedDate
        End Get
        Set(ByVal Value As Date)
            mdatRecordRetrievedDate = Value
        End Set
    End Property

    Public Property MeetingModifiedDate() As Date
        Get
            Return mdatMeetingModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatMeetingModifiedDate = Value
        End Set
    End Property

    Public Property MeetingModifiedBy() As Integer
        Get
            Return mintMeetingModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintMeetingModifiedBy = Value
        End Set
    End Property

#End Region 'Properties

#Region "Methods"
    ''' <summary>
    ''' intMinId selects the mtgMeetingSequence row to delete along with everything hanging off it.
    ''' intUser is passed through only to the audit entry written at the end.
    ''' </summary>
    Public Sub Remove(ByVal intMinId As Integer, ByVal intUser As Integer)
        Dim cnDel As OleDbConnection = Nothing
        Dim dtnDel As OleDbTransaction = Nothing
        Dim cnDelSql As SqlClient.SqlConnection = Nothing
        Dim dtnDelSql As SqlClient.SqlTransaction = Nothing
        ' A zero id returns at once, with no connection opened and no audit row written.
        If intMinId = 0 Then Exit Sub
        Try
            'Open a DB transaction. If error, reverse all posts.
            If SETTINGS.IsAccessDb Then 'OLE DB
                ' The same SETTINGS.DbConnStr feeds both branches, so it must be in the format the
                ' chosen provider expects.
                cnDel = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
                cnDel.Open()
                dtnDel = cnDel.BeginTransaction
                Dim cmdDel As New OleDbCommand
                cmdDel.Connection = cnDel
                cmdDel.Transaction = dtnDel
                cmdDel.CommandType = CommandType.Text
                ' Action updates go first because they reach the sequence only through
                ' mtgMeetingAction. Once the actions are deleted, this join would find nothing and
                ' the updates would be left behind. The id is an Integer, so ToString yields plain
                ' digits: 42 ends the statement with "= 42".
                cmdDel.CommandText = "delete mtgMeetingActionUpdate.* " & _
                    "from mtgMeetingActionUpdate" & _
                    " inner join (mtgMeetingAction" & _
                    " inner join mtgMeetingSequence" & _
                    " on mtgMeetingAction.mtgMeetingSequenceId = " & _
                    "mtgMeetingSequence.mtgMeetingSequenceId)" & _
                    " on mtgMeetingAction.mtgActionId = " & _
                    "mtgMeetingActionUpdate.mtgActionId" & _
                    " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' Actions are removed only after their updates, for the ordering reason above.
                ' Both deletes share the transaction, so neither is visible until the commit.
                cmdDel.CommandText = "delete mtgMeetingAction.* " & _
                "from mtgMeetingAction" & _
                " inner join mtgMeetingSequence" & _
                " on mtgMeetingAction.mtgMeetingSequenceId = " & _
                "mtgMeetingSequence.mtgMeetingSequenceId" & _
                " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' Attendees link to minutes by mtgMeetingId, not to the sequence directly. The
                ' join must therefore run through mtgMeetingMinutes, which has to happen before
                ' the next statement deletes those minutes.
                cmdDel.CommandText = "delete mtgMeetingAttendee.* " & _
                "from mtgMeetingAttendee" & _
                " inner join (mtgMeetingMinutes" & _
                " inner join mtgMeetingSequence" & _
                " on mtgMeetingMinutes.mtgMeetingSequenceId = " & _
                "mtgMeetingSequence.mtgMeetingSequenceId)" & _
                " on mtgMeetingMinutes.mtgMeetingId = " & _
                "mtgMeetingAttendee.mtgMeetingId" & _
                " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' Minutes are deleted after the attendees that depend on them.
                cmdDel.CommandText = "delete mtgMeetingMinutes.* " & _
                "from mtgMeetingMinutes" & _
                " inner join mtgMeetingSequence" & _
                " on mtgMeetingMinutes.mtgMeetingSequenceId = " & _
                "mtgMeetingSequence.mtgMeetingSequenceId" & _
                " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' Documents hang directly off the sequence, so their position relative to the
                ' minutes does not matter, but they must go before the sequence row.
                cmdDel.CommandText = "delete mtgMeetingDocument.* " & _
                "from mtgMeetingDocument" & _
                " inner join mtgMeetingSequence" & _
                " on mtgMeetingDocument.mtgMeetingSequenceId = " & _
                "mtgMeetingSequence.mtgMeetingSequenceId" & _
                " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' The parent row goes last, once every join above that referenced it has already
                ' run.
                cmdDel.CommandText = "delete mtgMeetingSequence.* " & _
                     "from mtgMeetingSequence" & _
                     " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' Nothing is permanent until this commit. An exception from any earlier statement
                ' reaches the Catch with all six deletes still undone.
                dtnDel.Commit()
            Else 'SQL Server
                ' The SQL Server branch repeats the same six deletes in the same order, but in
                ' T-SQL's "delete table from ... join" form instead of Access's "delete table.*"
                ' with nested parenthesised joins.
                cnDelSql = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
                cnDelSql.Open()
                dtnDelSql = cnDelSql.BeginTransaction
                Dim cmdDel As New SqlClient.SqlCommand
                cmdDel.Connection = cnDelSql
                cmdDel.Transaction = dtnDelSql
                cmdDel.CommandType = CommandType.Text
                ' The joins here are chained rather than nested. The chain still walks from update
                ' to action to sequence, so this statement must precede the action delete for the
                ' same reason as in the OLE DB branch.
                cmdDel.CommandText = "delete mtgMeetingActionUpdate " & _
                     "from mtgMeetingActionUpdate" & _
                     " inner join mtgMeetingAction" & _
                     " on (mtgMeetingAction.mtgActionId = " & _
                     "mtgMeetingActionUpdate.mtgActionId)" & _
                     " inner join mtgMeetingSequence" & _
                     " on (mtgMeetingAction.mtgMeetingSequenceId = " & _
                    "mtgMeetingSequence.mtgMeetingSequenceId)" & _
                     " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                cmdDel.CommandText = "delete mtgMeetingAction " & _
                "from mtgMeetingAction" & _
                " inner join mtgMeetingSequence" & _
                " on (mtgMeetingAction.mtgMeetingSequenceId = " & _
                "mtgMeetingSequence.mtgMeetingSequenceId)" & _
                " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' As in the OLE DB branch, attendees are found through minutes by mtgMeetingId, so
                ' this statement must run before the minutes delete.
                cmdDel.CommandText = "delete mtgMeetingAttendee " & _
                "from mtgMeetingAttendee" & _
                " inner join mtgMeetingMinutes" & _
                " on (mtgMeetingMinutes.mtgMeetingId = " & _
                "mtgMeetingAttendee.mtgMeetingId)" & _
                " inner join mtgMeetingSequence" & _
                " on (mtgMeetingMinutes.mtgMeetingSequenceId = " & _
                "mtgMeetingSequence.mtgMeetingSequenceId)" & _
                " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                cmdDel.CommandText = "delete mtgMeetingMinutes " & _
                "from mtgMeetingMinutes" & _
                " inner join mtgMeetingSequence" & _
                " on (mtgMeetingMinutes.mtgMeetingSequenceId = " & _
                "mtgMeetingSequence.mtgMeetingSequenceId)" & _
                " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                cmdDel.CommandText = "delete mtgMeetingDocument " & _
                "from mtgMeetingDocument" & _
                " inner join mtgMeetingSequence" & _
                " on (mtgMeetingDocument.mtgMeetingSequenceId = " & _
                "mtgMeetingSequence.mtgMeetingSequenceId)" & _
                " where mtgMeetingSequence.mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' Here the column is unqualified because only one table is in scope.
                cmdDel.CommandText = "delete mtgMeetingSequence " & _
                "from mtgMeetingSequence" & _
                " where mtgMeetingSequenceId = " & intMinId.ToString
                cmdDel.ExecuteNonQuery()

                ' Commit for the SqlClient path. Afterwards the connection is closed by the
                ' Finally block.
                dtnDelSql.Commit()
            End If 'Access / SQL

        Catch ex As Exception
            ' The transaction variable is still Nothing if the connection failed to open or
            ' BeginTransaction threw. The rollback is then skipped and only the original exception
            ' propagates.
            If SETTINGS.IsAccessDb Then
                If dtnDel IsNot Nothing Then dtnDel.Rollback()
            Else
                If dtnDelSql IsNot Nothing Then dtnDelSql.Rollback()
            End If
            ' A bare Throw keeps the original stack trace. Because it leaves the method, the audit
            ' call after End Try runs only when the deletes were committed.
            Throw
        Finally
            ' The Finally block runs on both success and failure. It checks IsAccessDb again to
            ' pick which connection to close, and closes only one that exists and is still open,
            ' so a failed Open does not cause a second exception here.
            If SETTINGS.IsAccessDb Then
                If cnDel IsNot Nothing AndAlso cnDel.State = ConnectionState.Open Then _
                cnDel.Close()
            Else
                If cnDelSql IsNot Nothing AndAlso cnDelSql.State = ConnectionState.Open Then _
                cnDelSql.Close()
            End If

        End Try
        'update the audit table
        Call UpdateAuditTrail("MTG", intMinId, 0, 0, "mtgMeetingSequence", _
            "D", "Meeting sequence deleted.", Date.Now, intUser)
    End Sub

#End Region 'Methods

End Class
