' Holds one row of mtgMeetingSequence in memory with its related minutes, actions and documents,
' and writes the row back. Retrieve fills the fields and records the database clock time of the
' read. Update later compares that time with the stored modified date so it does not save over
' another user's change, then writes the row through a data adapter and logs an audit entry. The
' child collections are loaded by the Retrieve methods for minutes, actions and documents and
' saved by the matching Update methods, which all key on the sequence id. A new sequence must
' therefore go through Update before its children are saved, and choices specific to each database
' follow SETTINGS.IsAccessDb.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class MeetingSequence

    ''' <summary>
    ''' Leaves the database settings as they are, so SETTINGS must already hold the connection
    ''' before Retrieve or Update is called.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>The form the main program uses: names the database for this and later calls, which all read SETTINGS.</summary>
    Public Sub New(ByVal bAccessDatabase As Boolean, ByVal strConn As String)
        Setup.UseDatabase(bAccessDatabase, strConn)
    End Sub
    Private mintMeetingSequenceId As Integer
    Private mintMeetingLevelId As Integer
    Private mstrMeetingLevel As String
    Private mstrMeetingTitle As String
    Private mstrMeetingPurpose As String
    Private mstrMeetingDefaultVenue As String
    Private mstrMeetingFrequency As String
    Private mintMeetingDay As Integer
    Private mstrMeetingDateDesc As String
    ''' <summary>
    ''' Nothing here means no initial date: Update stores it as DBNull, and Retrieve maps a null or
    ''' empty column back to Nothing.
    ''' </summary>
    Private mdatMeetingInitialDate As Date
    ''' <summary>
    ''' Server time when the row was read, or when this instance last saved it; Update refuses to
    ''' save when the stored modified date is later than this.
    ''' </summary>
    Private mdatRecordRetrievedDate As Date
    Private mdatMeetingSequenceModifiedDate As Date
    ''' <summary>
    ''' Written to mtgMeetingModifiedBy and used as the user of the audit entry in Update.
    ''' </summary>
    Private mintMeetingSequenceModifiedBy As Integer
    Private mbMeetingSequenceDisabled As Boolean
    Private mbMeetingSequenceDeleted As Boolean
    Private mbMeetingSequenceAdded As Boolean
    Private mbMeetingSequenceModified As Boolean

    ''' <summary>
    ''' Each collection is replaced as a whole by its Retrieve method and handed, with the sequence
    ''' id, to the matching helper object's Update; the helper objects live as long as this
    ''' instance.
    ''' </summary>
    Dim mcolMinutes As New Collection
    Dim ctrlMinutes As New Minutes
    Dim mcolActions As New Collection
    Dim ctrlActions As New MinutesActions
    Dim mcolDocuments As New Collection
    Dim ctrlDocuments As New Documents

    ''' <summary>
    ''' Setting this replaces the collection that MinutesUpdate saves; Actions and Documents below
    ''' work the same way for their own Update methods.
    ''' </summary>
    Public Property Minutes() As Collection
        Get
            Return mcolMinutes
        End Get
        Set(ByVal vNewValue As Collection)
            mcolMinutes = vNewValue
        End Set
    End Property

    Public Property Actions() As Collection
        Get
            Return mcolActions
        End Get
        Set(ByVal vNewValue As Collection)
            mcolActions = vNewValue
        End Set
    End Property

    Public Property Documents() As Collection
        Get
            Return mcolDocuments
        End Get
        Set(ByVal vNewValue As Collection)
            mcolDocuments = vNewValue
        End Set
    End Property

    Property MeetingSequenceDeleted() As Boolean
        Get
            Return mbMeetingSequenceDeleted
        End Get
        Set(ByVal Value As Boolean)
            mbMeetingSequenceDeleted = Value
        End Set
    End Property

    Property MeetingSequenceAdded() As Boolean
        Get
            Return mbMeetingSequenceAdded
        End Get
        Set(ByVal Value As Boolean)
            mbMeetingSequenceAdded = Value
        End Set
    End Property

    Property MeetingSequenceModified() As Boolean
        Get
            Return mbMeetingSequenceModified
        End Get
        Set(ByVal Value As Boolean)
            mbMeetingSequenceModified = Value
        End Set
    End Property
    Property MeetingSequenceId() As Integer
        Get
            Return mintMeetingSequenceId
        End Get
        Set(ByVal Value As Integer)
            mintMeetingSequenceId = Value
        End Set
    End Property

    Property MeetingLevel() As String
        Get
            Return mstrMeetingLevel
        End Get
        Set(ByVal Value As String)
            mstrMeetingLevel = Value
        End Set
    End Property

    Property MeetingLevelId() As Integer
        Get
            Return mintMeetingLevelId
        End Get
        Set(ByVal Value As Integer)
            mintMeetingLevelId = Value
        End Set
    End Property

    Property MeetingTitle() As String
        Get
            Return mstrMeetingTitle
        End Get
        Set(ByVal Value As String)
            mstrMeetingTitle = Value
        End Set
    End Property

    Property MeetingPurpose() As String
        Get
            Return mstrMeetingPurpose
        End Get
        Set(ByVal Value As String)
            mstrMeetingPurpose = Value
        End Set
    End Property

    Property MeetingDefaultVenue() As String
        Get
            Return mstrMeetingDefaultVenue
        End Get
        Set(ByVal Value As String)
            mstrMeetingDefaultVenue = Value
        End Set
    End Property

    Property MeetingFrequency() As String
        Get
            Return mstrMeetingFrequency
        End Get
        Set(ByVal Value As String)
            mstrMeetingFrequency = Value
        End Set
    End Property


    Property MeetingDay() As Integer
        Get
            Return mintMeetingDay
        End Get
        Set(ByVal Value As Integer)
            mintMeetingDay = Value
        End Set
    End Property


    Property MeetingDateDesc() As String
        Get
            Return mstrMeetingDateDesc
        End Get
        Set(ByVal Value As String)
            mstrMeetingDateDesc = Value
        End Set
    End Property
    Property MeetingInitialDate() As Date
        Get
            Return mdatMeetingInitialDate
        End Get
        Set(ByVal Value As Date)
            mdatMeetingInitialDate = Value
        End Set
    End Property

    Property RecordRetrievedDate() As Date
        Get
            Return mdatRecordRetrievedDate
        End Get
        Set(ByVal Value As Date)
            mdatRecordRetrievedDate = Value
        End Set
    End Property

    Property MeetingSequenceDisabled() As Boolean
        Get
            Return mbMeetingSequenceDisabled
        End Get
        Set(ByVal Value As Boolean)
            mbMeetingSequenceDisabled = Value
        End Set
    End Property


    Property MeetingSequenceModifiedDate() As Date
        Get
            Return mdatMeetingSequenceModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatMeetingSequenceModifiedDate = Value
        End Set
    End Property

    Property MeetingSequenceModifiedBy() As Integer
        Get
            Return mintMeetingSequenceModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintMeetingSequenceModifiedBy = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the row with the given id, and with bRetrieveChildren also loads its minutes, actions
    ''' and documents. Returns True when the row was found; when no row matched (a new sequence) it
    ''' returns False and the fields keep their previous values. Errors go to ExceptionHandler and
    ''' return False.
    ''' </summary>
    Function Retrieve(ByVal intReferenceId As Integer, Optional ByVal bRetrieveChildren As Boolean = False) As Boolean
        Dim dsSequence As New DataSet
        Dim dRow As DataRow
        Dim strSQLQuery As String

        On Error GoTo RetrieveError

        ' ServerDateTime is taken from the database clock, Now() on Access and GetDate() on SQL
        ' Server, so the retrieval baseline does not depend on the local clock.
        strSQLQuery = "SELECT *, " & IIf(SETTINGS.IsAccessDb, "Now()", "GetDate()") & " as ServerDateTime " & _
                      " FROM mtgMeetingSequence" & _
                      " WHERE mtgMeetingSequenceId = " & intReferenceId
        Call RetrieveDataSet(dsSequence, strSQLQuery, "")

        If dsSequence.Tables.Count > 0 Then
            If dsSequence.Tables(0).Rows.Count > 0 Then
                Retrieve = True
                dRow = dsSequence.Tables(0).Rows(0)

                mintMeetingSequenceId = dRow("mtgMeetingSequenceId")
                mstrMeetingLevel = dRow("mtgMeetingLevel").ToString
                mintMeetingLevelId = dRow("mtgMeetingLevelId")
                mstrMeetingTitle = dRow("mtgMeetingTitle").ToString
                mstrMeetingPurpose = Trim$(dRow("mtgMeetingPurpose").ToString)
                mstrMeetingDefaultVenue = dRow("mtgMeetingDefaultVenue").ToString
                mstrMeetingFrequency = dRow("mtgMeetingFrequency").ToString
                mstrMeetingDateDesc = dRow("mtgMeetingDateDesc").ToString
                ' IIf evaluates both branches, which is harmless here because both only call
                ' ToString. A null column becomes an empty string, fails IsNumeric and gives 0,
                ' while a string such as "3" is converted to 3 on assignment under Option Strict
                ' Off.
                mintMeetingDay = IIf(IsNumeric(dRow("mtgMeetingDay").ToString), dRow("mtgMeetingDay").ToString, 0)
                ' A null date column gives an empty string, so the field becomes Nothing (the Date
                ' default), which Update writes back as DBNull.
                mdatMeetingInitialDate = IIf(IsDate(dRow("mtgMeetingInitialDateTime").ToString), dRow("mtgMeetingInitialDateTime").ToString, Nothing)
                ' The disabled flag is held in the database as the string "1" or "0"; any other
                ' value reads as not disabled.
                mbMeetingSequenceDisabled = IIf(dRow("mtgSequenceDisabled").ToString = "1", True, False)
                mdatRecordRetrievedDate = IIf(IsDate(dRow("ServerDateTime").ToString), dRow("ServerDateTime").ToString, Nothing)
                mdatMeetingSequenceModifiedDate = IIf(IsDate(dRow("mtgMeetingModifiedDate").ToString), dRow("mtgMeetingModifiedDate").ToString, Nothing)
                mintMeetingSequenceModifiedBy = IIf(IsNumeric(dRow("mtgMeetingModifiedBy").ToString), dRow("mtgMeetingModifiedBy").ToString, 0)
            End If
        End If
        dsSequence.Dispose()

        ' Children are loaded whenever requested, even when no sequence row matched, and they use
        ' the id passed in rather than the loaded one.
        If bRetrieveChildren Then
            Call RetrieveMinutes(intReferenceId)
            Call RetrieveActions(intReferenceId)
            Call RetrieveDocuments(intReferenceId)
        End If

        Exit Function

RetrieveError:

        Retrieve = False

        Call ExceptionHandler()
    End Function
    ''' <summary>
    ''' Replaces Minutes with whatever the helper returns for this id, discarding any unsaved
    ''' changes in the old collection.
    ''' </summary>
    Function RetrieveMinutes(ByVal intRefNumber As Integer) As Boolean
        mcolMinutes = ctrlMinutes.RetrieveRelated(intRefNumber)

    End Function
    Function RetrieveActions(ByVal intRefNumber As Integer) As Boolean


        mcolActions = ctrlActions.RetrieveRelated(intRefNumber)

    End Function
    Function RetrieveDocuments(ByVal intRefNumber As Integer) As Boolean

        mcolDocuments = ctrlDocuments.RetrieveRelated(intRefNumber, "")

    End Function
    ''' <summary>
    ''' Writes the fields to the row with the given id, or inserts a new row when bNewItem is set.
    ''' Id 0 without bNewItem returns False with nothing written, and so does a failed concurrency
    ''' check. Errors also return False but, unlike Retrieve, do not call ExceptionHandler.
    ''' </summary>
    Function Update(ByVal intReferenceId As Integer, Optional ByVal bNewItem As Boolean = False) As Boolean
        Dim OleDbcnTmp As OleDbConnection
        Dim SQLcnTmp As SqlConnection
        Dim OleDbdaTmp As OleDbDataAdapter
        Dim SQLdaTmp As SqlDataAdapter
        Dim cBuilder As OleDbCommandBuilder
        Dim SQLCommandBuilder As SqlCommandBuilder

        Dim strSQLQuery As String
        Dim type As String = "U"
        Dim datStoredModifiedDate As Date = Nothing
        Dim datAuditDate As Date = Date.Now
        Dim intModifiedBy As Integer
        Dim dsSequence As New DataSet
        Dim dRow As DataRow
        Dim strAuditText As String 'minuteActivity

        On Error GoTo UpdateError

        RetrieveCurrentServerDateTime()

        If intReferenceId = 0 And Not bNewItem Then Exit Function

        If bNewItem Then
            ' A WHERE clause that never matches returns an empty table carrying the column schema,
            ' which the command builder needs to produce the INSERT for the row added below.
            strSQLQuery = "SELECT * FROM mtgMeetingSequence WHERE 1=0"
        Else
            strSQLQuery = "SELECT * FROM mtgMeetingSequence WHERE mtgMeetingSequenceId = " & intReferenceId
        End If

        If SETTINGS.IsAccessDb Then
            OleDbcnTmp = New OleDbConnection(SETTINGS.DbConnStr)
            OleDbdaTmp = New OleDbDataAdapter(strSQLQuery, OleDbcnTmp)
            cBuilder = New OleDbCommandBuilder(OleDbdaTmp)
            OleDbdaTmp.Fill(dsSequence)
        Else
            SQLcnTmp = New SqlConnection(SETTINGS.DbConnStr)
            SQLdaTmp = New SqlDataAdapter(strSQLQuery, SQLcnTmp)
            SQLCommandBuilder = New SqlCommandBuilder(SQLdaTmp)
            SQLdaTmp.Fill(dsSequence)
        End If

        If dsSequence.Tables.Count > 0 Then
            If bNewItem Then
                dRow = dsSequence.Tables(0).NewRow()
                dsSequence.Tables(0).Rows.Add(dRow)
                ' Marks the audit entry as an addition; an existing row keeps the default "U".
                type = "A"
            End If

            If dsSequence.Tables(0).Rows.Count > 0 Then
                dRow = dsSequence.Tables(0).Rows(0)

                ' For a new row, or when the stored date is null, datStoredModifiedDate stays Nothing
                ' and the check below passes.
                If IsDate(dRow("mtgMeetingModifiedDate")) Then datStoredModifiedDate = dRow("mtgMeetingModifiedDate")

                ' Example: read at 10:00:00 and stored modified date 10:00:05 gives 5 seconds, so
                ' the save is refused and returns False. After this instance's own save both
                ' values are the same server time, the difference is 0, and the next save passes.
                If DateDiff(DateInterval.Second, mdatRecordRetrievedDate, datStoredModifiedDate) > 0 Then
                    MsgBox("Current record has been modified by another user. Please re-apply changes then re-save record.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                    Exit Function
                End If

                dRow("mtgMeetingSequenceId") = mintMeetingSequenceId
                dRow("mtgMeetingLevel") = mstrMeetingLevel
                dRow("mtgMeetingLevelId") = mintMeetingLevelId
                dRow("mtgMeetingTitle") = mstrMeetingTitle
                dRow("mtgMeetingDefaultVenue") = mstrMeetingDefaultVenue
                dRow("mtgMeetingFrequency") = mstrMeetingFrequency
                dRow("mtgMeetingDay") = mintMeetingDay
                dRow("mtgMeetingDateDesc") = mstrMeetingDateDesc
                ' IIf is needed because a Date field cannot hold DBNull, so an empty date
                ' (Nothing) is swapped for DBNull.Value here.
                dRow("mtgMeetingInitialDateTime") = IIf(mdatMeetingInitialDate = Nothing, System.DBNull.Value, mdatMeetingInitialDate)
                ' On Access an empty purpose is written as one space; Retrieve trims it, so it
                ' reads back as empty.
                If SETTINGS.IsAccessDb And mstrMeetingPurpose = "" Then
                    mstrMeetingPurpose = Space(1)
                End If
                dRow("mtgMeetingPurpose") = mstrMeetingPurpose
                dRow("mtgSequenceDisabled") = IIf(mbMeetingSequenceDisabled, "1", "0")
                ' The same server time is written as the modified date, used as the audit time
                ' and, after the save, kept as the new retrieval baseline.
                datAuditDate = SETTINGS.ServerDateTime
                dRow("mtgMeetingModifiedDate") = SETTINGS.ServerDateTime
                dRow("mtgMeetingModifiedBy") = mintMeetingSequenceModifiedBy
                intModifiedBy = mintMeetingSequenceModifiedBy
                ' Only the first 100 characters of the title go into the audit text, and only the
                ' message for an addition uses them.
                strAuditText = Left$(mstrMeetingTitle, 100)
            End If

            If SETTINGS.IsAccessDb Then
                If bNewItem Then
                    ' The handler is attached only for inserts and runs during the adapter's
                    ' Update call below, before the new id is read back from the row.
                    AddHandler OleDbdaTmp.RowUpdated, AddressOf OnRowUpdatedOleDBMainKey
                End If
                OleDbdaTmp.Update(dsSequence)
                OleDbcnTmp.Close()
                OleDbdaTmp.Dispose()
                OleDbdaTmp = Nothing
            Else
                If bNewItem Then
                    AddHandler SQLdaTmp.RowUpdated, AddressOf OnRowUpdatedSQLMainKey
                End If
                SQLdaTmp.Update(dsSequence)
                SQLcnTmp.Close()
                SQLdaTmp.Dispose()
                SQLdaTmp = Nothing
            End If

            If dsSequence.Tables(0).Rows.Count > 0 Then mdatRecordRetrievedDate = datAuditDate

            If bNewItem Then
                ' The key of the inserted row is read back after the adapter's Update and becomes
                ' both this object's id and the id in the audit entry; MinutesUpdate,
                ' ActionsUpdate and DocumentsUpdate rely on it.
                mintMeetingSequenceId = dsSequence.Tables(0).Rows(0)("mtgMeetingSequenceId")
                intReferenceId = mintMeetingSequenceId
            End If
        End If

        ' When no row matched an existing id, nothing is written, yet the function still returns
        ' True and logs an update entry with user 0.
        Update = True

        Select Case type
            ' Example: a new sequence titled Board gives "New Meeting Sequence Board record
            ' added.".
            Case "A" : strAuditText = "New Meeting Sequence " & strAuditText & " record added."
            Case "U" : strAuditText = "Meeting Sequence record updated."
            Case "D" : strAuditText = "Meeting Sequence record deleted."
        End Select

        ' The audit time is the server time when a row was written, and otherwise the local time
        ' taken at the start of Update.
        UpdateAuditTrail("MTG", intReferenceId, 0, 0, "mtgMeetingSequence", type, strAuditText, datAuditDate, intModifiedBy)

        Exit Function

UpdateError:

        Update = False
    End Function
    ''' <summary>
    ''' Saves Minutes under the current sequence id, so for a new sequence call it only after Update
    ''' has set that id; ActionsUpdate and DocumentsUpdate follow the same rule.
    ''' </summary>
    Function MinutesUpdate() As Boolean
        MinutesUpdate = ctrlMinutes.Update(mintMeetingSequenceId, mcolMinutes)
    End Function

    Function ActionsUpdate() As Boolean
        ActionsUpdate = ctrlActions.Update(mintMeetingSequenceId, mcolActions)
    End Function

    Function DocumentsUpdate() As Boolean
        DocumentsUpdate = ctrlDocuments.Update(mintMeetingSequenceId, mcolDocuments)
    End Function
End Class
