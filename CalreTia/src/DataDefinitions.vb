' Shared data-access and form helpers for a Windows Forms application. A global SETTINGS object
' decides whether each query goes through OleDb (Access) or SqlClient, and it supplies the
' connection string, reference data and message caption, so it must be assigned before any routine
' here runs. RetrieveDataSet is the common read path, and RetrieveCurrentServerDateTime uses it to
' stamp SETTINGS.ServerDateTime. UpdateAuditTrail writes one audit row through a command-builder
' adapter, and the RowUpdated handlers copy newly generated identity values back into inserted
' rows. The combo routines bind either fixed code lists or copies of SETTINGS.DsReference tables
' to ComboBoxes, with PopulateReferenceCombo choosing between them by table name.
Imports System
Imports System.Data
Imports System.Runtime.InteropServices
Imports System.String
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Configuration.Install
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms

Module welleRioDataDefinitions
    ''' <summary>
    ''' Global settings read by every routine in modWelleRioDataUtilities for the database type,
    ''' connection string, message caption, reference dataset and server time.
    ''' </summary>
    Public SETTINGS As GeneralSettings
End Module

Public Enum UpdateAction
    Delete
    Update
    Add
End Enum

''' <summary>
''' SelectionType is the kind of item passed to the GetDataSet delegate, with None for no selection.
''' </summary>
Public Enum SelectionType
    Programme
    Project
    Initiative
    Objective
    Organisation
    SubProgramme
    SubProject
    None
End Enum

#Region "Delegates"
''' <summary>
''' Delegate types give the signatures of routines that other code can pass around and invoke;
''' nothing here binds them to an implementation.
''' </summary>
Public Delegate Function GetUser() As User
Public Delegate Function GetDataSet(ByRef dataSet As DataSet, ByVal sql As String, ByVal selectType As SelectionType) As Boolean
Public Delegate Function ExecuteSqlString(ByVal sql As String) As Boolean
Public Delegate Function GetEmailAddress(ByVal item As String) As String
Public Delegate Function GetPersonFromMailAddress(ByVal mail As String) As String
Public Delegate Function SendEmail(ByVal mailTo As String, ByVal subject As String, ByVal body As String) As Boolean
Public Delegate Function GetCurrencySymbol() As String
Public Delegate Function GetPersonReportInitials(ByVal item As String, ByVal returnBlank As Boolean) As String
Public Delegate Function GetPersonnelCost(ByVal item As String) As Decimal
Public Delegate Function GetProgrammeCode(ByVal progId As String) As String
Public Delegate Function GetProjectCode(ByVal projId As String) As String
Public Delegate Function GetOrganisationCode(ByVal project As String) As String
Public Delegate Function GetDocumentExtension(ByVal file As String) As String
Public Delegate Function GetReadOnly() As Boolean
Public Delegate Function GetReferenceText(ByVal item As String, ByVal tableName As String, ByVal includeID As Boolean, ByVal additionalFormat As Integer) As String
Public Delegate Function GetStringPiece(ByVal str As String, ByVal pos As Integer, ByVal delim As String) As String
Public Delegate Function FormatDate(ByVal _date As Date, ByVal type As Integer) As String
Public Delegate Function FormatSingleLineDisplay(ByVal details As String) As String
Public Delegate Sub SetMainSaveState(ByVal state As Boolean)
Public Delegate Sub ColumnClick(ByVal listView As System.Windows.Forms.ListView, ByVal column As Integer, ByVal _date As Boolean, ByVal specialSort As Integer)
Public Delegate Function AddTreeNode(ByVal treeView As System.Windows.Forms.TreeView, ByVal parentNodeId As String, ByVal nodeId As String, ByVal nodeText As String, ByVal bSelect As Boolean) As Boolean
Public Delegate Sub FindTreeNode(ByVal treeView As System.Windows.Forms.TreeView, ByVal parentNode As System.Windows.Forms.TreeNode, ByVal nodeId As String, ByRef notFound As Boolean)
#End Region

''' <summary>
''' Holds one user's details as plain fields; because it is a Structure it is copied on assignment,
''' so changing a copy does not change the original.
''' </summary>
Public Structure User
    Dim UserName As String
    Dim UserID As String
    Dim UserPassword As String
    Dim UserLevel As Integer
    Dim UserAccess As Integer
    Dim UserOrganisations As String
    Dim UserProgrammes As String
    Dim UserProjects As String
End Structure


Module modWelleRioDataUtilities

#Region "Error handlers"
    ''' <summary>
    ''' Reads the VB Err object, so it only reports something useful when called from an On Error
    ''' handler while Err still holds the failure; it shows a critical message box and then logs the
    ''' same text.
    ''' </summary>
    Sub ExceptionHandler()
        Dim str As String

        str = "An error has occurred : " & Err.Description & " " & Err.Source
        MsgBox(str, MsgBoxStyle.Critical, SETTINGS.MsgCaption)
        ApplicationLogEntry(str)

    End Sub

    ''' <summary>
    ''' Writes an Error entry to the Application event log under a fixed source name. Its own On
    ''' Error handler is empty, so any failure here simply ends the sub and never raises back into
    ''' ExceptionHandler. Such a failure could come from creating the source, which needs sufficient
    ''' rights.
    ''' </summary>
    Private Sub ApplicationLogEntry(ByVal strMessage As String)
        On Error GoTo LocalError

        Dim objEventLog As New System.Diagnostics.EventLog()

        ' The source has to be registered before WriteEntry can use it, so it is created the first
        ' time it is missing.
        If Not System.Diagnostics.EventLog.SourceExists("Velvidex") Then
            System.Diagnostics.EventLog.CreateEventSource("Velvidex", "Application")
        End If

        'Set the source and logname for the EventLog instance before calling WriteEntry.
        objEventLog.Source = "Velvidex"
        objEventLog.Log = "Application"

        'Store the desired event type in an EventLogEntryType instance.
        Dim myEvent As System.Diagnostics.EventLogEntryType = System.Diagnostics.EventLogEntryType.Error

        'Now write to the log.
        objEventLog.WriteEntry(String.Concat("Error : ", strMessage), myEvent)
        ' Exit Sub stops the success path from falling through into the LocalError label.
        Exit Sub
LocalError:

    End Sub
#End Region

#Region "Audit Trail Transactions"
    ''' <summary>
    ''' Inserts a single mntAuditTrail row built from the arguments, using whichever provider
    ''' SETTINGS.IsAccessDb selects. It returns True on success; on any error it shows a warning and
    ''' returns False.
    ''' </summary>
    Function UpdateAuditTrail(ByVal AuditItemType As String,
                                                                  ByVal AuditItemID As Integer,
                                                                  ByVal AuditChildID As Integer,
                                                                  ByVal AuditExtraID As Integer,
                                                                  ByVal AuditTable As String,
                                                                  ByVal AuditAction As String,
                                                                  ByVal AuditDetails As String,
                                                                  ByVal AuditDateTime As DateTime,
                                                                  ByVal AuditUserId As Integer) As Boolean


        On Error GoTo LocalError
        Dim objOleDbDataAdapter As OleDbDataAdapter
        Dim objSqlDataAdapter As SqlDataAdapter
        Dim objOleDbCommandBuilder As OleDbCommandBuilder
        Dim objSqlCommandBuilder As SqlCommandBuilder
        Dim objOleDbConnection As OleDbConnection
        Dim objSqlConnection As SqlConnection

        Dim ds As New DataSet
        Dim dr As DataRow
        ' First retreive the current data set.
        Dim strSQL As String = "SELECT * FROM mntAuditTrail WHERE 1=0"
        ' The WHERE 1=0 query returns no rows but still gives Fill the mntAuditTrail column
        ' schema, so the command builder can generate the INSERT that Update later needs.
        If SETTINGS.IsAccessDb Then
            objOleDbConnection = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            objOleDbDataAdapter = New OleDb.OleDbDataAdapter(strSQL, objOleDbConnection)
            objOleDbCommandBuilder = New OleDb.OleDbCommandBuilder(objOleDbDataAdapter)
            objOleDbDataAdapter.Fill(ds)
        Else
            objSqlConnection = New SqlConnection(SETTINGS.DbConnStr)
            objSqlDataAdapter = New SqlDataAdapter(strSQL, objSqlConnection)
            objSqlCommandBuilder = New SqlCommandBuilder(objSqlDataAdapter)
            objSqlDataAdapter.Fill(ds)
        End If

        ' Then add the new row.
        If ds.Tables.Count > 0 Then
            dr = ds.Tables(0).NewRow
            ds.Tables(0).Rows.Add(dr)

            ' Because the table was filled empty, the row just added is always Rows(0), which this
            ' block populates column by column.
            With ds.Tables(0).Rows(0)
                .Item("mntAuditItemType") = AuditItemType
                .Item("mntAuditItemID") = AuditItemID
                .Item("mntAuditChildID") = AuditChildID
                .Item("mntAuditExtraID") = AuditExtraID
                .Item("mntAuditTable") = AuditTable
                .Item("mntAuditAction") = AuditAction
                .Item("mntAuditDetails") = AuditDetails
                .Item("mntAuditDateTime") = AuditDateTime
                .Item("mntAuditUserId") = AuditUserId
            End With


            ' Update sends the one Added row as an INSERT; Fill and Update open and close the
            ' connection themselves, so the Close that follows only tidies up.
            If SETTINGS.IsAccessDb Then
                objOleDbDataAdapter.Update(ds)
                'Tidy up
                objOleDbConnection.Close()
                objOleDbDataAdapter.Dispose()
                objOleDbDataAdapter = Nothing
            Else
                objSqlDataAdapter.Update(ds)
                'Tidy up
                objSqlConnection.Close()
                objSqlDataAdapter.Dispose()
                objSqlDataAdapter = Nothing
            End If
        End If

        ' The Return placed before the label keeps success out of the error path; if Fill produced
        ' no table, nothing is written but True is still returned.
        Return True

' Failures here show a warning instead of calling ExceptionHandler, so nothing reaches the event
' log and the caller sees only False.
LocalError:
        MsgBox("Audit trail could not be updated with the latest amendments.", MsgBoxStyle.Exclamation, SETTINGS.MsgCaption)
        Return False

    End Function
#End Region

#Region "Database transactions"
    ''' <summary>
    ''' Fills objDS with the rows of strSQL using the provider chosen by SETTINGS.IsAccessDb,
    ''' returning True on success and False for empty SQL or any error (after ExceptionHandler has
    ''' reported it).
    ''' </summary>
    Function RetrieveDataSet(ByRef objDS As DataSet, ByVal strSQL As String, _
                    Optional ByVal strTableName As String = "") As Boolean
        On Error GoTo LocalError

        'Routine populates the passed dataset with data drawn from the database
        '(as defined in the SQL) and returns it to the calling formcode.

        Dim objOleDbDataAdapter As OleDbDataAdapter
        Dim objSqlDataAdapter As SqlDataAdapter
        Dim objOleDbCommandBuilder As OleDbCommandBuilder
        Dim objSqlCommandBuilder As SqlCommandBuilder
        Dim objOleDbConnection As OleDbConnection
        Dim objSqlConnection As SqlConnection

        ' The dataset is created before the SQL check, so the caller always gets a non-Nothing
        ' dataset back even when False is returned.
        If objDS Is Nothing Then
            objDS = New DataSet
        End If

        If strSQL = "" Then
            Return False
        End If
        If SETTINGS.IsAccessDb Then
            objOleDbConnection = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            objOleDbDataAdapter = New OleDb.OleDbDataAdapter(strSQL, objOleDbConnection)
            objOleDbCommandBuilder = New OleDb.OleDbCommandBuilder(objOleDbDataAdapter)
            ' Without a name the adapter fills its default table, named Table; with a name the
            ' rows go into that table, so repeated calls with different names build up several
            ' tables in one dataset.
            If strTableName = "" Then
                objOleDbDataAdapter.Fill(objDS)
            Else
                objOleDbDataAdapter.Fill(objDS, strTableName)
            End If

            'Tidy up
            objOleDbConnection.Close()
            objOleDbDataAdapter.Dispose()
            objOleDbDataAdapter = Nothing
        Else
            objSqlConnection = New SqlConnection(SETTINGS.DbConnStr)
            objSqlDataAdapter = New SqlDataAdapter(strSQL, objSqlConnection)
            objSqlCommandBuilder = New SqlCommandBuilder(objSqlDataAdapter)
            If strTableName = "" Then
                objSqlDataAdapter.Fill(objDS)
            Else
                objSqlDataAdapter.Fill(objDS, strTableName)
            End If

            'Tidy up
            objSqlConnection.Close()
            objSqlDataAdapter.Dispose()
            objSqlDataAdapter = Nothing
        End If

        Return True

LocalError:
        ExceptionHandler()
        Return False

    End Function

    ''' <summary>
    ''' Sets SETTINGS.ServerDateTime to the database server's current time. It falls back to the
    ''' local clock when the query fails or yields no date.
    ''' </summary>
    Function RetrieveCurrentServerDateTime() As Boolean
        'This function retrieves the current date and tim from the SQL server database
        'as a string value. The received value is then updated to the SETTINGS.ServerDateTime
        'variable that can be used to access stored date or time information.
        'Additionally, the ServerDateTime variable is used for audit trail information.

        'This function should only ever be called once for each user at start up
        'in order to maintain consistancy for updates and amendments to the database.

        On Error GoTo LocalError

        Dim ds As New DataSet
        Dim strSQL As String

        ' The local time is stored first, so SETTINGS.ServerDateTime always holds a value even if
        ' the query below returns nothing usable.
        SETTINGS.ServerDateTime = Now()

        ' For example, with IsAccessDb True this builds "SELECT Now() AS ServerDateTime;", and for
        ' SQL Server "SELECT GetDate() AS ServerDateTime;".
        strSQL = IIf(SETTINGS.IsAccessDb, "SELECT Now()", "SELECT GetDate()") & " AS ServerDateTime;"
        ' The result of RetrieveDataSet is not checked; if it fails it has already reported
        ' through ExceptionHandler, this function keeps the local time and still returns True.
        RetrieveDataSet(ds, strSQL)

        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    ' IsDate guards CDate so that a null or non-date value leaves the local
                    ' fallback in place instead of raising an error.
                    If IsDate(ds.Tables(0).Rows(0).Item(0)) Then SETTINGS.ServerDateTime = CDate(ds.Tables(0).Rows(0).Item(0))
                End If
            End If
        End If

        Return True

LocalError:
        SETTINGS.ServerDateTime = Now
        Return False

    End Function

    Sub OnRowUpdatedOleDBMainKey(ByVal sender As Object, ByVal args As OleDbRowUpdatedEventArgs)
        'Get the command being executed from the dataadapter.
        Dim command As OleDbCommand = CType(sender, OleDbDataAdapter).SelectCommand

        ' Get the Connection.
        Dim connection As OleDbConnection = command.Connection

        ' Create command
        Dim cmdNewID As OleDbCommand
        Dim n As Integer = 0

        ' Create the OleDbCommand
        cmdNewID = New OleDbCommand("SELECT @@IDENTITY", connection)

        'Return the key from the insert command if an identity key was returned.
        If args.StatementType = StatementType.Insert Then
            'Retrieve the identity value and store it in the main key column.
            n = CInt(cmdNewID.ExecuteScalar())
            ' The main key is assumed to be the first column; for example, if the database
            ' assigned identity 57, Row(0) becomes 57 so the in-memory row matches the stored one.
            args.Row(0) = n
        End If
    End Sub

    ''' <summary>
    ''' SqlClient counterpart of OnRowUpdatedOleDBMainKey with the same rules: same connection for
    ''' the identity query, sender must be a SqlDataAdapter, and only inserts are handled.
    ''' </summary>
    Sub OnRowUpdatedSQLMainKey(ByVal sender As Object, ByVal args As SqlRowUpdatedEventArgs)
        'Get the command being executed from the dataadapter.
        Dim command As SqlCommand = CType(sender, SqlDataAdapter).SelectCommand

        ' Get the Connection.
        Dim connection As SqlConnection = command.Connection

        ' Create command
        Dim cmdNewID As SqlCommand
        Dim n As Integer = 0

        ' Create the SqlCommand
        cmdNewID = New SqlCommand("SELECT @@IDENTITY", connection)

        'Return the key from the insert command if an identity key was returned.
        If args.StatementType = StatementType.Insert Then
            'Retrieve the identity value and store it in the main key column.
            n = CInt(cmdNewID.ExecuteScalar())
            ' Overwrites column 0 with the new identity, so the table's identity column must be
            ' its first column.
            args.Row(0) = n
        End If
    End Sub

    ''' <summary>
    ''' Same as OnRowUpdatedOleDBMainKey, but for tables whose identity sits in the second column,
    ''' so the value goes into Row(1).
    ''' </summary>
    Sub OnRowUpdatedOleDBSecondaryKey(ByVal sender As Object, ByVal args As OleDbRowUpdatedEventArgs)
        'Get the command being executed from the dataadapter.
        Dim command As OleDbCommand = CType(sender, OleDbDataAdapter).SelectCommand

        ' Get the Connection.
        Dim connection As OleDbConnection = command.Connection

        ' Create command
        Dim cmdNewID As OleDbCommand
        Dim n As Integer = 0

        ' Create the OleDbCommand
        cmdNewID = New OleDbCommand("SELECT @@IDENTITY", connection)

        'Return the key from the insert command if an identity key was returned.
        If args.StatementType = StatementType.Insert Then
            'Retrieve the identity value and store it in the secondary key column.
            n = CInt(cmdNewID.ExecuteScalar())
            args.Row(1) = n
        End If
    End Sub

    ''' <summary>
    ''' SqlClient version of the secondary-key handler; the identity from the inserting connection
    ''' is written into column 1 of the inserted row.
    ''' </summary>
    Sub OnRowUpdatedSQLSecondaryKey(ByVal sender As Object, ByVal args As SqlRowUpdatedEventArgs)
        'Get the command being executed from the dataadapter.
        Dim command As SqlCommand = CType(sender, SqlDataAdapter).SelectCommand

        ' Get the Connection.
        Dim connection As SqlConnection = command.Connection

        ' Create command
        Dim cmdNewID As SqlCommand
        Dim n As Integer = 0

        ' Create the SqlCommand
        cmdNewID = New SqlCommand("SELECT @@IDENTITY", connection)

        'Return the key from the insert command if an identity key was returned.
        If args.StatementType = StatementType.Insert Then
            'Retrieve the identity value and store it in the secondary key column.
            n = CInt(cmdNewID.ExecuteScalar())
            args.Row(1) = n
        End If
    End Sub

#End Region

#Region "Combo Routines"
    ''' <summary>
    ''' Binds a ComboBox to the rows of the first table in SETTINGS.DsReference plus a blank entry,
    ''' sorted by description, with the blank selected.
    ''' </summary>
    Function PopulatePersonCombo(ByVal cboPersonnel As ComboBox) As Boolean
        On Error GoTo LocalError
        'This code is used to filter the actual database results according to the values
        'that the user has permission to see and use based on Programmes, Projects,
        'Organisations or Access Level.
        'It filters the dataset that has been retrieved from the database and orders
        'the filtered results so that the calling formcode receives the restricted values.

        Dim dsPers As New DataSet, dsTemp As DataTable, dsPersTemp As DataTable
        Dim drRow As DataRow
        Dim intRow As Integer
        Dim dtfRows() As DataRow
        Dim blnSuccess As Boolean

        ' **Select temporary tables
        dsPersTemp = New DataTable
        'Anything that has previously been selected should still be available for selection
        dsPers = SETTINGS.DsReference.Copy
        dsTemp = dsPers.Tables(0)

        ' The blank row has ID "0" and empty text; because an empty string sorts before any other
        ' text, it lands at index 0, which SelectedIndex = 0 then selects.
        drRow = dsTemp.NewRow
        drRow(0) = "0"
        drRow(1) = ""
        dsTemp.Rows.Add(drRow)

        With dsPersTemp
            .Columns.Add("ID", System.Type.GetType("System.String"))
            .Columns.Add("Desc", System.Type.GetType("System.String"))
        End With

        ' **Select and order filtered values into dataset response (using updated dstemp)
        dtfRows = dsTemp.Select(True, "Desc", DataViewRowState.CurrentRows)

        ' The Select call above passes True as the filter, which keeps every current row, and
        ' sorts by a column named Desc, so the reference table must contain one. The loop copies
        ' the first two columns by position into the ID and Desc string columns.
        For intRow = 0 To dtfRows.Length - 1
            drRow = dsPersTemp.NewRow
            drRow("ID") = dtfRows(intRow).Item(0)
            drRow("Desc") = dtfRows(intRow).Item(1)
            dsPersTemp.Rows.Add(drRow)
        Next

        ' Add the retrieved values to the combo box
        cboPersonnel.DataSource = dsPersTemp
        ' ValueMember and DisplayMember take the column names ID and Desc from the new table, so
        ' SelectedValue returns the ID and the list shows the description.
        cboPersonnel.ValueMember = dsPersTemp.Columns(0).ToString
        cboPersonnel.DisplayMember = dsPersTemp.Columns(1).ToString

        'Tidy up
        cboPersonnel.SelectedIndex = 0
        dsPers = Nothing
        blnSuccess = True
        Return blnSuccess
LocalError:
        ExceptionHandler()
        Return False

    End Function

    ''' <summary>
    ''' Builds a fixed code list for the given table name and binds it to the ComboBox, with the
    ''' last row selected.
    ''' </summary>
    Private Function PopulateStandardCombo(ByVal cboReference As ComboBox, ByVal strTableName As String, _
                   Optional ByRef bDisplayId As Boolean = False) As Boolean
        On Error GoTo LocalError
        'Used to populate the combobox with pre-determined values if no standard code/text
        'populated in database table mnt___.

        Dim dsTemp As DataSet
        Dim dtTemp As DataTable
        Dim drNewRow As DataRow
        Dim intRow As Integer

        dsTemp = New DataSet
        ' The in-memory table takes the requested name, and its ID/Text columns serve as the value
        ' and display members.
        dtTemp = dsTemp.Tables.Add(strTableName)

        With dtTemp
            .Columns.Add("ID", System.Type.GetType("System.String"))
            .Columns.Add("Text", System.Type.GetType("System.String"))
        End With

        ' A name matching no Case leaves the table empty; SelectedIndex then becomes -1, so
        ' nothing is selected.
        Select Case strTableName
            Case "mntRAGStatus"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "R"
                drNewRow("Text") = "Red"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "A"
                drNewRow("Text") = "Amber"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "G"
                drNewRow("Text") = "Green"
                dtTemp.Rows.Add(drNewRow)
            Case "mntHMLFactor"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "H"
                drNewRow("Text") = "High"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "M"
                drNewRow("Text") = "Medium"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "L"
                drNewRow("Text") = "Low"
                dtTemp.Rows.Add(drNewRow)
            Case "mntRiskStatus"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "O"
                drNewRow("Text") = "Open"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "T"
                drNewRow("Text") = "Transf. to Issues"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "C"
                drNewRow("Text") = "Closed"
                dtTemp.Rows.Add(drNewRow)
            Case "mntIssueStatus"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "O"
                drNewRow("Text") = "Open"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "T"
                drNewRow("Text") = "Transf. from Risks"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "C"
                drNewRow("Text") = "Closed"
                dtTemp.Rows.Add(drNewRow)
            Case "mntActionStatus"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "O"
                drNewRow("Text") = "Open"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "C"
                drNewRow("Text") = "Closed"
                dtTemp.Rows.Add(drNewRow)
            Case "mntMinutesStatus"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "O"
                drNewRow("Text") = "Open"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "C"
                drNewRow("Text") = "Closed"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "P"
                drNewRow("Text") = "Pending Closure"
                dtTemp.Rows.Add(drNewRow)
            Case "mntInvolvement"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "F"
                drNewRow("Text") = "Full time"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "P"
                drNewRow("Text") = "Part time"
                dtTemp.Rows.Add(drNewRow)
            Case "mntContactType"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "O"
                drNewRow("Text") = "Office"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "M"
                drNewRow("Text") = "Mobile"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "E"
                drNewRow("Text") = "E-mail"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "F"
                drNewRow("Text") = "Fax"
                dtTemp.Rows.Add(drNewRow)
            Case "mntExpectedPossible"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "E"
                drNewRow("Text") = "Expected"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "P"
                drNewRow("Text") = "Possible"
                dtTemp.Rows.Add(drNewRow)
            Case "mntWeekDays"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "1"
                drNewRow("Text") = "Monday"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "2"
                drNewRow("Text") = "Tuesday"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "3"
                drNewRow("Text") = "Wednesday"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "4"
                drNewRow("Text") = "Thursday"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "5"
                drNewRow("Text") = "Friday"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "6"
                drNewRow("Text") = "Saturday"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "7"
                drNewRow("Text") = "Sunday"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "8"
                drNewRow("Text") = "TBC"
                dtTemp.Rows.Add(drNewRow)
            Case "mntDays"
                ' Do...Loop Until runs the body before testing, so intRow goes 1 to 31, giving 31
                ' rows whose ID and text are both the day number.
                intRow = 1
                Do
                    drNewRow = dtTemp.NewRow
                    drNewRow("ID") = intRow.ToString
                    drNewRow("Text") = intRow.ToString
                    dtTemp.Rows.Add(drNewRow)
                    intRow = intRow + 1
                Loop Until intRow > 31
            Case "mntFrequency"
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "D"
                drNewRow("Text") = "Daily"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "W"
                drNewRow("Text") = "Weekly"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "F"
                drNewRow("Text") = "Fortnightly"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "M"
                drNewRow("Text") = "Monthly"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "Q"
                drNewRow("Text") = "Quarterly"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "B"
                drNewRow("Text") = "Half yearly"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "A"
                drNewRow("Text") = "Annually"
                dtTemp.Rows.Add(drNewRow)
                drNewRow = dtTemp.NewRow
                drNewRow("ID") = "T"
                drNewRow("Text") = "TBC"
                dtTemp.Rows.Add(drNewRow)

        End Select

        ' Only the High/Medium/Low list gets a trailing blank "0" row, so that list defaults to
        ' blank rather than to Low.
        If strTableName = "mntHMLFactor" Then
            drNewRow = dtTemp.NewRow
            drNewRow("ID") = "0"
            drNewRow("Text") = ""
            dtTemp.Rows.Add(drNewRow)
        End If

        ' Add the retrieved values to the combo box
        cboReference.DataSource = dtTemp
        cboReference.ValueMember = dtTemp.Columns(0).ToString
        cboReference.DisplayMember = dtTemp.Columns(1).ToString
        ' The default selection is the last row: blank for mntHMLFactor, "TBC" for mntWeekDays and
        ' mntFrequency, "31" for mntDays (index 30), and the final status for the other lists.
        cboReference.SelectedIndex = cboReference.Items.Count - 1

        Return True
LocalError:
        ExceptionHandler()
        Return False

    End Function

    ''' <summary>
    ''' Binds a ComboBox to a copy of the named table from SETTINGS.DsReference, optionally showing
    ''' IDs in the text, and adds a blank entry that is selected by default.
    ''' </summary>
    Function PopulateGeneralReferenceCombo(ByVal cboReference As ComboBox, ByVal strTableName As String, _
                          Optional ByRef bDisplayId As Boolean = False) As Boolean

        ' *this routine populates the combo box with values directly drawn from the
        ' respective table in the reference database file                        *

        On Error GoTo LocalError

        Dim dsCodes As New DataSet, dtCodes As DataTable
        Dim drRow As DataRow

        dsCodes = SETTINGS.DsReference.Copy
        ' If the table name does not exist this yields Nothing, the next use raises an error, and
        ' the function returns False without any message.
        dtCodes = dsCodes.Tables(strTableName)

        ' With bDisplayId set, each display text gets its ID as a prefix; for example ID "3" with
        ' text "Closed" is shown as "3 - Closed". The copy keeps this change out of the shared
        ' reference data.
        If bDisplayId Then
            For Each drRow In dtCodes.Rows
                drRow(1) = drRow(0).ToString + " - " + drRow(1).ToString
            Next
        End If

        ' Add the retrieved values to the combo box
        drRow = dtCodes.NewRow
        ' The blank row is appended last, and the selection below picks index Count - 1, so the
        ' ComboBox starts on the empty entry.
        drRow(0) = "0"
        drRow(1) = ""
        dtCodes.Rows.Add(drRow)
        cboReference.DataSource = dtCodes
        cboReference.ValueMember = dtCodes.Columns(0).ToString
        cboReference.DisplayMember = dtCodes.Columns(1).ToString
        cboReference.SelectedIndex = cboReference.Items.Count - 1

        'Tidy up
        dsCodes = Nothing

        Return True

LocalError:
        Return False

    End Function

    ''' <summary>
    ''' Sends names of the fixed code lists to PopulateStandardCombo and every other name to
    ''' PopulateGeneralReferenceCombo, returning that routine's result.
    ''' </summary>
    Function PopulateReferenceCombo(ByVal cboReference As ComboBox, ByVal strTableName As String, _
                 Optional ByRef bDisplayId As Boolean = False) As Boolean
        ' *this routine populates the combo box with pre-determined values.
        ' a decision is taken about which routine to choose in this call.       *

        On Error GoTo LocalError

        ' These twelve names must match the Case labels in PopulateStandardCombo: a new fixed list
        ' needs adding in both places, or it would be looked up in the reference dataset instead.
        If strTableName = "mntRAGStatus" Or strTableName = "mntHMLFactor" Or _
                 strTableName = "mntRiskStatus" Or strTableName = "mntIssueStatus" Or _
                 strTableName = "mntActionStatus" Or strTableName = "mntInvolvement" Or _
                 strTableName = "mntContactType" Or _
                 strTableName = "mntExpectedPossible" Or strTableName = "mntWeekDays" Or _
                 strTableName = "mntFrequency" Or strTableName = "mntDays" Or strTableName = "mntMinutesStatus" Then
            Return PopulateStandardCombo(cboReference, strTableName, bDisplayId)
        Else
            Return PopulateGeneralReferenceCombo(cboReference, strTableName, bDisplayId)
        End If
        Return True

LocalError:
        ExceptionHandler()
        Return False

    End Function

#End Region

End Module
