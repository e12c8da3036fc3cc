Option Strict Off
Option Explicit On

''' <summary>
''' Starts the user maintenance program and holds the shared data-access, logging, audit, list
''' sorting and licence helpers that its form calls. Main runs the startup checks in a fixed order:
''' a single-instance check, command-line credentials, the XML configuration file (which sets
''' mbAccessDatabase and builds mstrConn), the database configuration row, the licence check and
''' then the user lookup. It stops at the first check that fails, before the form is created. The
''' data helpers choose OleDb or SqlClient from mbAccessDatabase and use the connection string built
''' during configuration, so configuration must be read before any query. Several helpers assign the
''' shared cnOleDB and cnSQL fields, and the RowUpdated handlers reuse those same connections to
''' read back identity values.
''' </summary>
Module modVelvidexUserMaintenance

    Public Sub Main()
        
        'Only allow ONE instance of application
        If CheckAppDuplication() = False Then Exit Sub

        'Extract parameters from command line 
        If GetCommandLineDetails() = False Then Exit Sub
        
        'Job initialisation and configuration file settings
        If PopulateConfigParameters() = False Then Exit Sub
        
        'Database configuration file settings
        If GetDatabaseParameters() = False Then Exit Sub

        'Check licence key
        If mbLicenceCheckOn Then CheckLicenceDetails()
        ' The failure flag is checked even when the licence check was skipped, so any earlier
        ' setting of mbLicenceFailure still blocks startup. End terminates the process at once
        ' instead of returning from Main.
        If mbLicenceFailure Then
            MsgBox(mstrCurrentMessage, MsgBoxStyle.Critical, mstrMessageCaption)
            End
        End If

        ' Or does not short-circuit, so CheckUserTable always runs and shows its own message, even
        ' when no user id was supplied. An empty id gives a non-numeric parse, an empty result and
        ' the "Unrecognised user details" message.
        If CheckUserTable() = False Or mstrCurrentUserId = "" Then Exit Sub

        ' The form decides in its own construction whether users were loaded. The dialog is shown
        ' only when that succeeded, but the form is disposed either way.
        Dim oForm As New frmVelvidexUserMaintenance
        If oForm.UsersRetrieved Then oForm.ShowDialog()
        oForm.Dispose()
        oForm = Nothing
        
    End Sub

    ''' <summary>
    ''' Returns True when this is the only running instance. On a second launch it warns the user
    ''' and returns False, so Main exits quietly.
    ''' </summary>
    Private Function CheckAppDuplication() As Boolean

        'Return TRUE if application is okay to proceed

        Dim aProcs() As Process
        Dim strAppName As String

        strAppName = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
        ' The current process is itself included in this array, so a count above one means another
        ' process with the same name is already running.
        aProcs = Process.GetProcessesByName(strAppName)
        If aProcs.Length > 1 Then
            CheckAppDuplication = False
            MsgBox("Application is already running on this PC." & vbNewLine & vbNewLine & "Check Windows Task Manager for details if required.", MsgBoxStyle.Exclamation, mstrMessageCaption)
        Else
            CheckAppDuplication = True
        End If

    End Function

    ''' <summary>
    ''' Splits the raw command line on single spaces and looks for "/user=" and "/pwd=" tokens.
    ''' Success depends only on a password token being present; a missing user token leaves the user
    ''' id empty, which Main rejects later.
    ''' </summary>
    Public Function GetCommandLineDetails() As Boolean

        'Return TRUE if User Name and Password details extracted OK from command line

        Dim bDetailsRetrieved As Boolean
        Dim iIndex As Integer
        Dim strDetails As String
        Dim strToken As String
        Dim strUserName As String = ""
        Dim strPassword As String = ""
        Dim strSplit As String
        Dim strCommand() As String

        GetCommandLineDetails = False
        bDetailsRetrieved = False
        strSplit = Space(1)

        strDetails = Command()
        ' Arguments cannot contain spaces under this split. Consecutive spaces only produce empty
        ' tokens, which match nothing.
        strCommand = strDetails.Split(strSplit.ToCharArray)

        For Each strToken In strCommand
            ' InStr is 1-based and returns 0 when the marker is absent, and 0 is treated as False
            ' on the next line. If several tokens match, the last one wins.
            iIndex = InStr(strToken, "/user=", CompareMethod.Binary)
            If iIndex Then
                ' Skips the six-character marker. For "/user=42", iIndex is 1 and Mid from
                ' position 7 gives "42".
                strUserName = Mid(strToken, iIndex + 6)
            End If
        Next

        For Each strToken In strCommand
            iIndex = InStr(strToken, "/pwd=", CompareMethod.Binary)
            If iIndex Then
                ' Reads from a fixed position 6, so it expects the token to begin with the
                ' five-character "/pwd=". For "/pwd=abc" this gives "abc".
                strPassword = Mid(strToken, 6)
                bDetailsRetrieved = True
            End If
        Next

        If bDetailsRetrieved = False Then
        Else
            'User details retrieved okay !
            mstrCurrentUserId = strUserName
            VelvidexUser.UserID = strUserName
            mstrCurrentPassword = strPassword
            GetCommandLineDetails = True
        End If

    End Function

    ''' <summary>
    ''' Returns True only when the lock file does not exist at all. A readable lock file, or one
    ''' that exists but cannot be parsed, leaves the result False and shows the in-use message.
    ''' </summary>
    Private Function CheckLockTable() As Boolean

        'Return TRUE if okay to proceed

        Dim oDataRow As DataRow
        Dim oDataSet As DataSet
        Dim oDataTable As DataTable
        Dim strMessage As String
        Dim strName As String = ""
        Dim strDateTime As String = ""
        Dim strUserID As String = ""

        CheckLockTable = False
        oDataSet = New DataSet

        Try
            ' The lock file sits directly in mstrDatabasePath, which the XML-data setup forces to
            ' end in a backslash so this concatenation forms a valid path.
            oDataSet.ReadXml(mstrDatabasePath & "VelvidexLocking.xml", XmlReadMode.Auto)
            Try
                oDataTable = oDataSet.Tables(0)
                ' Each row overwrites the previous values, so the message names the holder from
                ' the last row. A missing table or column is swallowed by the inner Catch, and the
                ' generic message is used instead.
                For Each oDataRow In oDataTable.Rows
                    strUserID = oDataRow("UserId").ToString
                    strName = oDataRow("DisplayName").ToString
                    strDateTime = oDataRow("LoginDateTime").ToString
                Next
            Catch
            End Try
        Catch
            If IO.File.Exists(mstrDatabasePath & "VelvidexLocking.xml") Then
            Else
                CheckLockTable = True
            End If
        End Try

        If CheckLockTable = False Then
            If strName <> "" Then
                strMessage = "The database is currently in use by " & strName & ". Session start time = " & strDateTime & ". "
            Else
                strMessage = "The database is currently in use."
            End If
            strMessage = strMessage & vbNewLine & "Software version is single-user access only."
            MsgBox(strMessage, MsgBoxStyle.Exclamation, mstrMessageCaption)
        End If

    End Function

    ''' <summary>
    ''' Looks up the command-line user by numeric id and accepts them only if they are an
    ''' administrator, are not disabled and supplied the stored password, checked in that order.
    ''' Every rejection shows a message, and the result is True only on a full match.
    ''' </summary>
    Private Function CheckUserTable() As Boolean

        'Return TRUE if user details check out okay

        Dim strSQL As String
        Dim objData As DataSet
        Dim oDataRow As DataRow
        Dim bPasswordError As Boolean = False
        Dim strDisabled As String
        Dim strLevel As String
        Dim strAccess As String
        Dim strPassword As String
        Dim lngUserId As Long

        CheckUserTable = False

        ' Only a value that parses as a Long reaches the SQL text. Anything else becomes a query
        ' that returns the table schema with no rows, which ends in the "Unrecognised user
        ' details" path.
        If Long.TryParse(mstrCurrentUserId, lngUserId) Then
            strSQL = "SELECT * FROM mntUser WHERE mntUserID = " & lngUserId.ToString(Globalization.CultureInfo.InvariantCulture)
        Else
            strSQL = "SELECT * FROM mntUser WHERE 1=0"
        End If

        ' objData is Nothing here, so GetDataSet creates the DataSet through its ByRef parameter.
        If GetDataSet(objData, strSQL) = False Then
            MsgBox("Application cannot continue due to database connection problems.", MsgBoxStyle.Critical, mstrMessageCaption)
            CheckUserTable = False
        Else
            With objData
                If .Tables.Count > 0 Then
                    If .Tables(0).Rows.Count > 0 Then

                        ' Only the first matching row is examined. Every column is compared as
                        ' text, so the flags must be stored as "0" and "1".
                        oDataRow = .Tables(0).Rows(0)
                        strPassword = oDataRow("mntUserPassword").ToString
                        strAccess = oDataRow("mntUserAccess").ToString
                        strLevel = oDataRow("mntUserLevel").ToString
                        strDisabled = oDataRow("mntUserDisabled").ToString

                        ' Access code "0" is the one labelled Administrator in
                        ' PopulateStandardCombo. Any other value, including an empty one, is
                        ' refused.
                        If strAccess <> "0" Then
                            MsgBox("User must have welleRio administrator privileges to access the User Maintenance module.", MsgBoxStyle.Exclamation, mstrMessageCaption)
                            CheckUserTable = False
                            GoTo CheckUserExit
                        End If

                        If strDisabled = "1" Then
                            MsgBox("User account has been disabled.", MsgBoxStyle.Exclamation, mstrMessageCaption)
                            CheckUserTable = False
                            GoTo CheckUserExit
                        End If

                        If strPassword = mstrCurrentPassword Then
                            CheckUserTable = True
                            GoTo CheckUserExit
                        Else
                            ' Assigning 1 to a Boolean stores True. The flag lets the message
                            ' below tell a wrong password apart from a user that was not found.
                            bPasswordError = 1
                        End If
                        
                    End If
                    
                End If

            End With

            If bPasswordError Then
                MsgBox("Incorrect password details entered.", MsgBoxStyle.Exclamation, mstrMessageCaption)
            Else
                MsgBox("Unrecognised user details entered.", MsgBoxStyle.Exclamation, mstrMessageCaption)
            End If

            objData.Dispose()
            objData = Nothing
                        
        End If

' The success path and the early rejections jump here, which skips the generic user message and
' the disposal below.
CheckUserExit:

    End Function

    ''' <summary>
    ''' Reads the database section of the XML configuration with a forward-only reader, tracking
    ''' which block and element it is inside, and then turns those values into the connection
    ''' string. It returns False with a message only when the file cannot be opened or read.
    ''' Otherwise its result is whatever PopulatePersonalPreferences returns.
    ''' </summary>
    Private Function PopulateConfigParameters() As Boolean

        Dim xmlConfig As Xml.XmlTextReader
        Dim strCurrentElement As String
        Dim intNewLine As Integer = 1
        Dim bGraphicDetails As Boolean = False
        Dim bDatabaseDetails As Boolean = False
        Dim bLicenceDetails As Boolean = False
        Dim strSecurity As String = ""

        mstrApplicationPath = Application.StartupPath & IO.Path.DirectorySeparatorChar

        Try
            ' The primary configuration file is tried first, and the second file name is used only
            ' if it fails.
            xmlConfig = New Xml.XmlTextReader(mstrApplicationPath & "VelvidexConfiguration.xml")
            ' With no resolver, external resources such as referenced DTDs are not fetched while
            ' parsing.
            xmlConfig.XmlResolver = Nothing
            ' This first Read is where a missing or malformed file raises the error, so the
            ' fallback can be tried inside these Try blocks.
            xmlConfig.Read()
        Catch
            Try
                xmlConfig = New Xml.XmlTextReader(mstrApplicationPath & "WelleRioConfiguration.xml")   '9.2.0
                xmlConfig.XmlResolver = Nothing
                xmlConfig.Read()
            Catch
                MsgBox("Could not load the welleRio configuration file." & vbNewLine & "Unable to proceed with the application.", MsgBoxStyle.Exclamation, mstrMessageCaption)
                PopulateConfigParameters = False
                Exit Function
            End Try
        End Try

        ' Whitespace is dropped, so Text nodes carry only real values and are not mistaken for
        ' element content.
        xmlConfig.WhitespaceHandling = Xml.WhitespaceHandling.None

        Try
        Do While xmlConfig.Read

            Select Case xmlConfig.NodeType

                Case Xml.XmlNodeType.Element

                    Select Case xmlConfig.Name
                        Case "NewDataSet"
                            'Do nothing
                        Case "DatabaseParameters"
                            bDatabaseDetails = True
                        Case Else
                            If xmlConfig.LineNumber = 2 Then
                                'Do nothing
                            Else
                                'Start of new element
                                strCurrentElement = xmlConfig.Name
                            End If
                    End Select

                ' Text is applied to the element most recently opened, and only while inside the
                ' DatabaseParameters block. The same element name in another block is ignored.
                Case Xml.XmlNodeType.Text

                    If bDatabaseDetails Then
                        If strCurrentElement = "DatabaseType" Then
                            ' Only the exact text "Access" selects OleDb. Any other value leaves
                            ' mbAccessDatabase as it was, so the SqlClient branches are used.
                            If xmlConfig.Value = "Access" Then
                                mbAccessDatabase = True
                            End If
                        End If
                        If strCurrentElement = "DatabasePath" Then
                            mstrDatabasePath = xmlConfig.Value
                        End If
                        If strCurrentElement = "DatabaseConnection" Then
                            mstrConn = xmlConfig.Value
                            ' The provider copy keeps the raw configured text, before the data
                            ' source and password are appended below.
                            mstrDatabaseProvider = mstrConn
                        End If
                        If strCurrentElement = "DatabaseSecurity" Then
                            strSecurity = xmlConfig.Value
                        End If
                    End If

                Case Xml.XmlNodeType.EndElement
                    Select Case xmlConfig.Name
                        Case "NewDataSet"
                            'Do nothing
                        Case "GraphicParameters"
                            bGraphicDetails = False
                        Case "LicenceParameters"
                            bLicenceDetails = False
                        Case "DatabaseParameters"
                            bDatabaseDetails = False
                        Case Else
                    End Select

            End Select

        Loop
        Catch
            ' Any read error after opening closes the file and reports the same failure as an
            ' unopenable file.
            xmlConfig.Close()
            MsgBox("Could not load the welleRio configuration file." & vbNewLine & "Unable to proceed with the application.", MsgBoxStyle.Exclamation, mstrMessageCaption)
            PopulateConfigParameters = False
            Exit Function
        End Try

        If Not (xmlConfig Is Nothing) Then
            xmlConfig.Close()
        End If

        'Set database connection details
        If mbAccessDatabase Then
            ' Builds the OleDb string as connection text, then a forced semicolon, then the data
            ' source, then the optional password. For example, "X" with a path P becomes "X;Data
            ' source = P;".
            If mstrDatabasePath = "" Then mstrDatabasePath = mstrApplicationPath & "Access\welleRio.mdb"
            If mstrConn = "" Then mstrConn = "Microsoft.Jet.OLEDB.4.0;"
            If Not Right(mstrConn, 1) = ";" Then mstrConn = mstrConn & ";"
            mstrConn = mstrConn & "Data source = " & mstrDatabasePath & ";"
            If Not strSecurity = "" Then
                ' The configured security value is passed through GetDatabasePassword before it is
                ' placed in the connection string, not used as written.
                strSecurity = GetDatabasePassword(strSecurity)
                mstrConn = mstrConn & "Persist Security Info=False;Jet OLEDB:Database Password=" & strSecurity & ";"
            End If
        End If

        If mbXMLData Then
            If mstrDatabasePath = "" Then mstrDatabasePath = mstrApplicationPath & "XML Data\"
            ' Forces a trailing backslash so that file names can be appended straight onto the
            ' path, as CheckLockTable does.
            If Not Right(mstrDatabasePath, 1) = "\" Then mstrDatabasePath = mstrDatabasePath & "\"
        End If

        ' PopulatePersonalPreferences returns True when it returns, even if no preferences file
        ' exists, so a missing preferences file does not stop startup.
        PopulateConfigParameters = PopulatePersonalPreferences()


    End Function

    ''' <summary>
    ''' Fills objDS from strSQL through an adapter that opens and closes its own connection from
    ''' mstrConn. It returns False without any message on empty SQL or any error, so callers show
    ''' their own text.
    ''' </summary>
    Public Function GetDataSet(ByRef objDS As DataSet, ByVal strSQL As String) As Boolean

        'Return dataset filled with data from defined SQL statement

        On Error GoTo GetDataExit
        ' The function exits before objDS is created, so with empty SQL a caller passing Nothing
        ' still gets Nothing back.
        If strSQL = "" Then Exit Function

        If objDS Is Nothing Then
            objDS = New DataSet
        End If

        If mbAccessDatabase Then
            'MS Access database
            Dim oData As New OleDb.OleDbDataAdapter(strSQL, mstrConn)
            Dim oOLECmd As OleDb.OleDbCommandBuilder
            oOLECmd = New OleDb.OleDbCommandBuilder(oData)
            oData.Fill(objDS)
            oData.Dispose()
            oData = Nothing
        Else
            'SQL-type database
            Dim oData As New SqlClient.SqlDataAdapter(strSQL, mstrConn)
            Dim oSQLCmd As SqlClient.SqlCommandBuilder
            oSQLCmd = New SqlClient.SqlCommandBuilder(oData)
            oData.Fill(objDS)
            oData.Dispose()
            oData = Nothing
        End If

        Return True

' This label is reached only through On Error, because the success path returns just above it.
GetDataExit:
        Return False

    End Function

    ''' <summary>
    ''' Flips the sort order stored in the ListView's Tag between 1 and 2 on each click and re-sorts
    ''' with ListViewItemComparer. A Tag that is not numeric counts as 1, so the first click applies
    ''' order 2 and the next applies order 1.
    ''' </summary>
    Public Sub ColumnClick(ByVal lvwSelect As ListView, ByVal ColumnHeader As Integer, Optional ByVal bDate As Boolean = False, Optional ByVal intSpecialSort As Integer = 0)

        Dim intSortOrder As Integer

        'Method to sort data by the column header selected
        If lvwSelect Is Nothing Then Exit Sub
        With lvwSelect
            intSortOrder = IIf(IsNumeric(lvwSelect.Tag), lvwSelect.Tag, 1)
            If intSortOrder = 1 Then
                intSortOrder = 2
            Else
                intSortOrder = 1
            End If

            If bDate Then
                ' Date columns always pass a special-sort value of 0, so intSpecialSort is ignored
                ' for them.
                .ListViewItemSorter = New ListViewItemComparer(ColumnHeader, intSortOrder, True, 0, False)
            Else
                .ListViewItemSorter = New ListViewItemComparer(ColumnHeader, intSortOrder, False, intSpecialSort, False)
            End If

            .Sort()
            ' The Tag is written after sorting, so it keeps the order that is currently displayed
            ' for the next click to flip.
            lvwSelect.Tag = intSortOrder
        End With

    End Sub

    ''' <summary>
    ''' Builds its text from the global Err object, so it only gives useful output when called from
    ''' an On Error handler. It shows the error and then writes it to the event log.
    ''' </summary>
    Public Sub ExceptionHandler()

        Dim strError As String

        strError = "An error has occurred : " & Err.Description & " " & Err.Source
        MsgBox(strError, MsgBoxStyle.Critical, mstrMessageCaption)
        ApplicationLogEntry(strError)

    End Sub

    Private Sub ApplicationLogEntry(ByVal strMessage As String)
        'application log error entry

        On Error GoTo LogErr

        Dim oLog As New EventLog
        Dim oEntry As Diagnostics.EventLogEntryType

        ' Creates the event source on first use. Any failure here or in writing jumps to LogErr,
        ' so logging problems never reach the caller.
        If Not EventLog.SourceExists("Velvidex") Then EventLog.CreateEventSource("Velvidex", "Application")
        oLog.Source = "Velvidex"
        oLog.Log = "Application"

        oEntry = EventLogEntryType.Error
        oLog.WriteEntry("Error : " & strMessage, oEntry)

LogErr:

    End Sub

    ''' <summary>
    ''' Appends one audit row through a CommandBuilder-generated INSERT. The "WHERE 1=0" query
    ''' returns only the table schema, so the added row is always Rows(0) and the only change sent
    ''' by Update. It returns False after a warning if any step fails.
    ''' </summary>
    Public Function UpdateAuditTrail(ByVal AuditItemType As String, ByVal AuditItemID As Integer, ByVal AuditChildID As Integer, ByVal AuditExtraID As Integer, ByVal AuditTable As String, ByVal AuditAction As String, ByVal AuditDetails As String, ByVal AuditUserId As Integer) As Boolean

        'Update audit table with details of latest activity

        On Error GoTo AuditError


        If mbAccessDatabase Then
            ' This replaces the shared connection field, which the RowUpdated handlers also read.
            cnOleDB = New OleDb.OleDbConnection(mstrConn)
        Else
            cnSQL = New SqlClient.SqlConnection(mstrConn)
        End If

        Dim oDataOLE As OleDb.OleDbDataAdapter
        Dim oDataSQL As SqlClient.SqlDataAdapter
        Dim oOLECmd As OleDb.OleDbCommandBuilder
        Dim oSQLCmd As SqlClient.SqlCommandBuilder
        Dim oData As New DataSet
        Dim strSQL As String = "SELECT * FROM mntAuditTrail WHERE 1=0"
        Dim oDataRow As DataRow

        If mbAccessDatabase Then
            oDataOLE = New OleDb.OleDbDataAdapter(strSQL, cnOleDB)
            oOLECmd = New OleDb.OleDbCommandBuilder(oDataOLE)
            oDataOLE.Fill(oData)
        Else
            oDataSQL = New SqlClient.SqlDataAdapter(strSQL, cnSQL)
            oSQLCmd = New SqlClient.SqlCommandBuilder(oDataSQL)
            oDataSQL.Fill(oData)
        End If

        If oData.Tables.Count > 0 Then

            oDataRow = oData.Tables(0).NewRow
            oData.Tables(0).Rows.Add(oDataRow)

            With oData.Tables(0).Rows(0)
                .Item("mntAuditItemType") = AuditItemType
                .Item("mntAuditItemID") = AuditItemID
                .Item("mntAuditChildID") = AuditChildID
                .Item("mntAuditExtraID") = AuditExtraID
                .Item("mntAuditTable") = AuditTable
                .Item("mntAuditAction") = AuditAction
                .Item("mntAuditDetails") = AuditDetails
                ' The timestamp comes from ServerDateTime, which reads this machine's clock.
                .Item("mntAuditDateTime") = ServerDateTime()
                .Item("mntAuditUserId") = AuditUserId
            End With

            If mbAccessDatabase Then
                ' The adapter opens the connection for the update when it is closed, and the
                ' explicit Close afterwards leaves the shared connection closed.
                oDataOLE.Update(oData)
                cnOleDB.Close()
                oDataOLE.Dispose()
                oDataOLE = Nothing
            Else
                oDataSQL.Update(oData)
                cnSQL.Close()
                oDataSQL.Dispose()
                oDataSQL = Nothing
            End If

        End If

        Return True

' Reached only through On Error, because the success path returns at the line above.
AuditError:
        MsgBox("Audit trail could not be updated with the latest amendments.", MsgBoxStyle.Exclamation, mstrMessageCaption)
        Return False

    End Function

    ''' <summary>
    ''' Like GetDataSet, but it binds the adapter to the shared connection field and can fill a
    ''' named table. On failure it also shows and logs the error through ExceptionHandler.
    ''' </summary>
    Public Function RetrieveDataSet(ByRef objDS As DataSet, ByVal strSQL As String, Optional ByVal strTableName As String = "") As Boolean

        'Return dataset filled with data from defined SQL statement

        On Error GoTo GetDataExit
        If objDS Is Nothing Then
            objDS = New DataSet
        End If

        ' Unlike GetDataSet, the DataSet is created before this check, so an empty query still
        ' hands the caller an empty DataSet while returning False.
        If strSQL = "" Then Exit Function

        If mbAccessDatabase Then
            'MS Access database
            cnOleDB = New OleDb.OleDbConnection(mstrConn)
            Dim oData As New OleDb.OleDbDataAdapter(strSQL, cnOleDB)
            Dim oOLECmd As OleDb.OleDbCommandBuilder
            oOLECmd = New OleDb.OleDbCommandBuilder(oData)
            If strTableName = "" Then
                oData.Fill(objDS)
            Else
                ' With a table name the result lands in that named table, so repeated calls can
                ' add several tables to one DataSet rather than filling Tables(0).
                oData.Fill(objDS, strTableName)
            End If
            cnOleDB.Close()
            oData.Dispose()
            oData = Nothing
        Else
            'SQL-type database
            cnSQL = New SqlClient.SqlConnection(mstrConn)
            Dim oData As New SqlClient.SqlDataAdapter(strSQL, cnSQL)
            Dim oSQLCmd As SqlClient.SqlCommandBuilder
            oSQLCmd = New SqlClient.SqlCommandBuilder(oData)
            If strTableName = "" Then
                oData.Fill(objDS)
            Else
                oData.Fill(objDS, strTableName)
            End If
            cnSQL.Close()
            oData.Dispose()
            oData = Nothing
        End If

        Return True

GetDataExit:
        RetrieveDataSet = False
        ExceptionHandler()

    End Function

    Public Sub OnRowUpdatedOleDBMainKey(ByVal sender As Object, ByVal args As OleDb.OleDbRowUpdatedEventArgs)

        'Purpose : To update main table after an "add" operation with the returned identity column value

        Dim lID As Integer = 0
        ' @@IDENTITY is tracked per connection, so cnOleDB must be the connection the adapter is
        ' updating through. The adapter keeps it open while the event fires, which ExecuteScalar
        ' requires.
        Dim oCmd As New OleDb.OleDbCommand("SELECT @@IDENTITY", cnOleDB)

        If args.StatementType = StatementType.Insert Then
            lID = oCmd.ExecuteScalar()
            args.Row.Item(0) = lID    'First column - ID column
        End If

    End Sub

    ''' <summary>
    ''' SqlClient counterpart of the main-key handler. It relies on cnSQL being the adapter's open
    ''' connection for the identity value to belong to this insert.
    ''' </summary>
    Public Sub OnRowUpdatedSQLMainKey(ByVal sender As Object, ByVal args As SqlClient.SqlRowUpdatedEventArgs)

        'Purpose : To update main table after an "add" operation with the returned identity column value

        Dim lID As Integer = 0
        Dim oCmd As New SqlClient.SqlCommand("SELECT @@IDENTITY", cnSQL)

        If args.StatementType = StatementType.Insert Then
            lID = oCmd.ExecuteScalar()
            args.Row.Item(0) = lID    'First column - ID column
        End If

    End Sub

    ''' <summary>
    ''' For child rows, the identity read after each insert is written into the second column
    ''' instead of the first.
    ''' </summary>
    Public Sub OnRowUpdatedOleDBSecondaryKey(ByVal sender As Object, ByVal args As OleDb.OleDbRowUpdatedEventArgs)

        'Purpose : To update secondary table after an "add" operation with the returned identity column value

        Dim lID As Integer = 0
        Dim oCmd As New OleDb.OleDbCommand("SELECT @@IDENTITY", cnOleDB)

        If args.StatementType = StatementType.Insert Then
            lID = oCmd.ExecuteScalar()
            ' Writes to the column at index 1, so child tables must keep their parent-id column in
            ' that position.
            args.Row.Item(1) = lID    'Second column - Parent ID column
        End If

    End Sub

    ''' <summary>
    ''' SqlClient counterpart of the secondary-key handler, writing the identity into column index 1
    ''' of the inserted row.
    ''' </summary>
    Public Sub OnRowUpdatedSQLSecondaryKey(ByVal sender As Object, ByVal args As SqlClient.SqlRowUpdatedEventArgs)

        'Purpose : To update secondary table after an "add" operation with the returned identity column value

        Dim lID As Integer = 0
        Dim oCmd As New SqlClient.SqlCommand("SELECT @@IDENTITY", cnSQL)

        If args.StatementType = StatementType.Insert Then
            lID = oCmd.ExecuteScalar()
            args.Row.Item(1) = lID    'Second column - Parent ID column
        End If

    End Sub

    ''' <summary>
    ''' Binds the combo to an in-memory two-column table, with ID as the value and Text as the
    ''' display. Only "mntAccessLevel" has rows. Any other name gives an empty list and
    ''' SelectedIndex -1.
    ''' </summary>
    Public Function PopulateStandardCombo(ByVal cboReference As ComboBox, ByVal strTableName As String) As Boolean

        'Return True if combo populated okay

        On Error GoTo GetComboExit

        Dim oData As New DataSet
        Dim oTable As DataTable
        Dim oRow As DataRow

        oTable = oData.Tables.Add(strTableName)
        With oTable
            .Columns.Add("ID", System.Type.GetType("System.String"))
            .Columns.Add("Text", System.Type.GetType("System.String"))
        End With
        
        Select Case strTableName
            Case "mntAccessLevel"
                'Create required data values
                oRow = oTable.NewRow
                oRow.Item("ID") = "0"
                oRow.Item("Text") = "Administrator"
                oTable.Rows.Add(oRow)

                oRow = oTable.NewRow
                oRow.Item("ID") = "1"
                oRow.Item("Text") = "General"
                oTable.Rows.Add(oRow)

                oRow = oTable.NewRow
                oRow.Item("ID") = "2"
                oRow.Item("Text") = "Read Only"
                oTable.Rows.Add(oRow)
            Case Else

        End Select

    
        cboReference.DataSource = oTable
        cboReference.ValueMember = oTable.Columns(0).ToString
        cboReference.DisplayMember = oTable.Columns(1).ToString
        ' Selects the last entry. For the access levels there are three items, so the index is 2
        ' and "Read Only" is preselected.
        cboReference.SelectedIndex = cboReference.Items.Count - 1

        Return True

GetComboExit:
        Call ExceptionHandler()
        Return False

    End Function

    ''' <summary>
    ''' Reads the licence key, licence company and sub-project flag from the first configuration
    ''' row. It stamps the database with the program's Major.Minor version when that differs from
    ''' the stored one. It returns False when the query fails, when the licence key is empty or when
    ''' any other error occurs.
    ''' </summary>
    Public Function GetDatabaseParameters() As Boolean

        'Get system configuration file settings

        On Error GoTo LoadDatabaseParametersError

        Dim objData As DataSet
        Dim oDataRow As DataRow
        Dim strVersion As String
        Dim strDatabaseVersion As String
        Dim strN1 As String
        Dim strN2 As String
        Dim strSQL As String

        objData = New DataSet

        'Get version number
        strN1 = System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Major.ToString
        strN2 = System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Minor.ToString
        ' Only Major and Minor are used. For assembly version 9.2.x.y this gives "9.2", and
        ' differing build numbers never cause an update.
        strVersion = strN1 & "." & strN2

        strSQL = "SELECT * FROM mntConfiguration"

        If Not GetDataSet(objData, strSQL) Then
            MsgBox("Application cannot continue due to database connection problems.", MsgBoxStyle.Critical, mstrMessageCaption)
            Return False
        Else
            With objData
                If .Tables.Count > 0 Then
                    If .Tables(0).Rows.Count > 0 Then

                        'Proceed to get configuration details
                        oDataRow = .Tables(0).Rows(0)
                        mstrLicenceKey = oDataRow("mntLicenceKey").ToString
                        mstrLicenceCompany = oDataRow("mntLicenceCompany").ToString
                        strDatabaseVersion = oDataRow("mntDatabaseVersion").ToString
                        ' The flag is True only when the stored value is exactly "1".
                        mbSubProgProjects = IIf(oDataRow("mntSubProgProjects").ToString = "1", True, False)

                    End If
                End If

            End With
        End If

        ' With no configuration row the key is never read, so this check reports the licence
        ' problem instead of a separate missing-row error.
        If mstrLicenceKey = "" Then
            MsgBox("Application cannot continue due to licence key problems [LK092].", MsgBoxStyle.Critical, mstrMessageCaption)
            GetDatabaseParameters = False
        Else
            If strDatabaseVersion <> strVersion Then
                ' The result of ExecuteSqlScript is ignored, so a failed version update is only
                ' reported by its own handler and startup still continues.
                ExecuteSqlScript("update mntConfiguration set mntDatabaseVersion='" & strVersion & "'")
            End If
            GetDatabaseParameters = True
        End If

        objData.Dispose()
        objData = Nothing

        Exit Function

LoadDatabaseParametersError:
        MsgBox("Application cannot continue due to database configuration file problems.", MsgBoxStyle.Critical, mstrMessageCaption)
        Return False

    End Function

    ''' <summary>
    ''' Runs one non-query statement on a freshly opened shared connection. Any error closes that
    ''' connection, logs the error through ExceptionHandler and returns False.
    ''' </summary>
    Public Function ExecuteSqlScript(ByVal strSQL As String) As Boolean

        'Use a command object to execute SQL command

        On Error GoTo ExecuteSQLError

        Dim bCheck As Boolean = False

        If mbAccessDatabase Then
            cnOleDB = New OleDb.OleDbConnection(mstrConn)
            ' The connection is opened explicitly here, because a command, unlike a data adapter,
            ' does not open its connection itself.
            cnOleDB.Open()
            Dim oOLECmd As New OleDb.OleDbCommand(strSQL, cnOleDB)
            oOLECmd.ExecuteNonQuery()
            cnOleDB.Close()
        Else
            cnSQL = New SqlClient.SqlConnection(mstrConn)
            cnSQL.Open()
            Dim oSQLCmd As New SqlClient.SqlCommand(strSQL, cnSQL)
            oSQLCmd.ExecuteNonQuery()
            cnSQL.Close()
        End If

        Return True

ExecuteSQLError:
        If mbAccessDatabase Then
            If Not (cnOleDB Is Nothing) Then cnOleDB.Close()
        Else
            If Not (cnSQL Is Nothing) Then cnSQL.Close()
        End If
        ExecuteSqlScript = False
        ExceptionHandler()

    End Function

    ''' <summary>
    ''' Reads the user preferences file in the same block-tracking way as the configuration, keeping
    ''' only the Username inside UserParameters. If neither file opens, it skips reading and still
    ''' returns True.
    ''' </summary>
    Private Function PopulatePersonalPreferences() As Boolean

        'Application personal preferences

        Dim xmlConfig As Xml.XmlTextReader
        Dim strCurrentElement As String
        Dim bGraphicDetails As Boolean = False
        Dim bUserDetails As Boolean = False
        Dim bCheck As Boolean = True

        Try
            xmlConfig = New Xml.XmlTextReader(mstrApplicationPath & "VelvidexPreferences.xml")
            xmlConfig.XmlResolver = Nothing
            xmlConfig.Read()
        Catch
            Try
                xmlConfig = New Xml.XmlTextReader(mstrApplicationPath & "WelleRioPreferences.xml")   '9.2.0
                xmlConfig.XmlResolver = Nothing
                xmlConfig.Read()
            Catch
                GoTo PersonalPreferrencesExit
            End Try
        End Try

        With xmlConfig
            .WhitespaceHandling = Xml.WhitespaceHandling.None

            Do While xmlConfig.Read
                Select Case xmlConfig.NodeType
                    Case Xml.XmlNodeType.Element

                        Select Case xmlConfig.Name
                            Case "NewDataSet"
                                'Do nothing
                            Case "GraphicParameters"
                                bGraphicDetails = True
                            Case "UserParameters"
                                bUserDetails = True
                            Case Else
                                If xmlConfig.LineNumber = 2 Then
                                    'Do nothing
                                Else
                                    'Start of new element
                                    strCurrentElement = xmlConfig.Name
                                End If
                        End Select

                    Case Xml.XmlNodeType.Text

                        If bUserDetails Then
                            Select Case strCurrentElement
                                Case "Username"
                                    ' Only the display name comes from preferences. The user id
                                    ' was already set from the command line.
                                    VelvidexUser.UserName = xmlConfig.Value
                                Case Else
                            End Select
                        End If

                    Case Xml.XmlNodeType.EndElement
                        Select Case xmlConfig.Name
                            Case "NewDataSet"
                                'Do nothing
                            Case "GraphicParameters"
                                bGraphicDetails = False
                            Case "UserParameters"
                                bUserDetails = False
                            Case Else
                        End Select

                End Select

            Loop

            If Not (xmlConfig Is Nothing) Then
                xmlConfig.Close()
            End If
        End With

PersonalPreferrencesExit:
        PopulatePersonalPreferences = bCheck

    End Function

    ''' <summary>
    ''' Despite the name, this returns the local machine's DateTime.Now and does not query the
    ''' database.
    ''' </summary>
    Public Function ServerDateTime() As Date

        'Get server date and time

        ServerDateTime = System.DateTime.Now

    End Function

    ''' <summary>
    ''' Derives the licence period, start date, version and user limit, either from a trial key or
    ''' through the GetLicence helpers. It validates them in order and sets mbLicenceFailure,
    ''' usually with mstrCurrentMessage, at the first problem. An unlimited period of 9999 also
    ''' turns licence checking off.
    ''' </summary>
    Public Sub CheckLicenceDetails()

        Dim datLicenceExpiry As Date
        Dim datLicenceStart As Date
        Dim datCurrent As Date
        Dim intDiff As Integer
        Dim intPeriod As Integer
        Dim oCultureInfo As System.Globalization.CultureInfo
        Dim strLicenceStart As String
        Dim strLicenceVersion As String

        ' Keys beginning "NONE" are trial keys: a 30-day period, the eight characters after the
        ' prefix as the start date, and one user.
        If Left(mstrLicenceKey, 4) = "NONE" Then
            intPeriod = 30
            strLicenceStart = Mid(mstrLicenceKey, 5, 8)
            strLicenceVersion = "TRIAL"
            mintLicenceUsers = 1
        Else
            intPeriod = GetLicencePeriod(mstrLicenceKey)
            strLicenceStart = GetLicenceStart(mstrLicenceKey)
            strLicenceVersion = GetLicenceVersion(mstrLicenceKey)
            mintLicenceUsers = GetLicenceUsers(mstrLicenceKey)
        End If

        ' This placeholder start value asks for the key to be initialised first and is tested
        ' before the date parse.
        If strLicenceStart = "XX/XX/XX" Then
            mstrCurrentMessage = "Please initialise your licence key details as the administrator in the main welleRio software before using User Maintenance."
            mbLicenceFailure = True
            Exit Sub
        End If

        If Not IsDate(strLicenceStart) Then
            mbLicenceFailure = True
            Exit Sub
        Else
            oCultureInfo = New System.Globalization.CultureInfo("en-GB")
            oCultureInfo.DateTimeFormat.ShortDatePattern = "yy/MM/dd"
            ' The custom pattern parses the start as a two-digit year, then month, then day,
            ' instead of the usual en-GB day-first order.
            datLicenceStart = Convert.ToDateTime(strLicenceStart, oCultureInfo)
            If mintLicenceUsers <> 0 Then
                ' A limit of 0 skips the user count check. Otherwise one user above the limit is
                ' tolerated: with a limit of 5, the check fails only at 7 or more current users.
                If mintCurrentUsers > mintLicenceUsers + 1 Then
                    mstrCurrentMessage = "The current licenced user limit has been exceeded. Please refer to the User Maintenance module."
                    mbLicenceFailure = True
                    Exit Sub
                End If
            End If
            ' A zero period or a start date equal to the default Date value is treated as an
            ' invalid key.
            If intPeriod = 0 Or datLicenceStart = #12:00:00 AM# Then
                mstrCurrentMessage = "The licence key for this software is invalid or could not be located."
                mbLicenceFailure = True
                Exit Sub
            End If
            ' The version must be present and not purely numeric.
            If strLicenceVersion = "" Or IsNumeric(strLicenceVersion) Then
                mstrCurrentMessage = "The licence version key for this software is invalid or could not be located."
                mbLicenceFailure = True
                Exit Sub
            End If
        End If

        If intPeriod = 9999 Then
            'No licence checking
            mbLicenceCheckOn = False
            mbLicenceFailure = False
        Else
            datLicenceExpiry = DateAdd(DateInterval.Day, intPeriod, datLicenceStart)
            datCurrent = Date.Today
            ' This is the number of days from today until expiry. With a 30-day period, 29 days
            ' after the start gives 1 and passes, while day 30 gives 0 and fails, so the expiry
            ' day itself is already refused.
            intDiff = DateDiff(DateInterval.Day, datCurrent, datLicenceExpiry)
            If intDiff < 1 Then
                mstrCurrentMessage = "You have exceeded the initial license period for this software."
                mbLicenceFailure = True
            End If
        End If

    End Sub

End Module
