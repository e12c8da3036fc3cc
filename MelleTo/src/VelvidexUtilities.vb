Option Strict Off
Option Explicit On

Imports CalreTia
Imports Microsoft.Office.Interop
Imports MelleTo.Velvidex

Module VelvidexUtilities

    Public Function CheckAppDuplication() As Boolean
        'Description:   Check if WelleRio application instance has already been launched
        'Returns:       Boolean: success indicator
        'Date:          11/05/2012
        'Modified:      11/05/2012

        Dim strProcessname As String
        Dim prsProcessList() As Diagnostics.Process

        strProcessname = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
        prsProcessList = Diagnostics.Process.GetProcessesByName(strProcessname)
        If prsProcessList.Length > 1 Then
            CheckAppDuplication = False
            MsgBox("Application is already running on this PC." & ControlChars.CrLf & ControlChars.CrLf & _
                "Check Windows Task Manager for details if required.", MsgBoxStyle.Exclamation, "WelleRio")
        Else
            CheckAppDuplication = True
        End If

    End Function
    Public Function LaunchWelleRioApplication(Optional ByVal strParameters As String = "") As Boolean
        'Description:   Launch WelleRio application
        'Parameters:    strParameters - data packet being passed to WelleRio application
        'Returns:       Boolean: success indicator
        'Date:          11/05/2012
        'Modified:      11/05/2012

        Dim strProcessName As String
        Dim strAppParameters As String
        Dim prsProcessList() As Diagnostics.Process


        strProcessName = "Lornero WelleRio"
        prsProcessList = Diagnostics.Process.GetProcessesByName(strProcessName)
        If prsProcessList.Length <= 0 Then
            strProcessName = strProcessName & ".exe"

            strAppParameters = " /user=" & VelvidexUser.UserID
            If strParameters <> "" Then strAppParameters = strAppParameters & " /seq=" & strParameters

            Try
                Shell(strProcessName & strAppParameters, AppWinStyle.NormalFocus, False, -1)
                LaunchWelleRioApplication = True
            Catch
                MsgBox("Minutes and Actions application incorrectly configured.", MsgBoxStyle.Critical, "WelleRio")
            End Try
        End If

    End Function
    Public Function GetCommandLineDetails() As Boolean
        'Description:   retrieves the details from the command line and saves the values
        'Returns:       Command Line details as appropriate from User and Project open together in one line
        'Date:          13/03/06
        'Modified:      13/03/06

        Dim strResult As String
        Dim strUserId As String = ""
        Dim strPassword As String = ""
        Dim lngPosition As Integer
        Dim strStringPiece As String
        Dim lngStringCounter As Integer
        Dim strStringPieces() As String
        Dim blnSuccess As Boolean = False
        Dim bPasswordFound As Boolean = False
        Dim strDelimiter As String

        'Get the command line
        strDelimiter = Space(1)
        strStringPiece = Command()
        strStringPieces = strStringPiece.Split(strDelimiter.ToCharArray)

        For Each strStringPiece In strStringPieces
            'Get user to be logged in
            lngPosition = InStr(strStringPiece, "/user=")
            If lngPosition <> 0 Then
                strUserId = Mid(strStringPiece, lngPosition + 6)
            End If
        Next

        'Check that the required records exist
        If strUserId = "" And Not mbSingleUser Then Exit Function
        'Create dummy user record for single use installation
        If mbSingleUser And strUserId = "" Then
            strUserId = "2"
            strPassword = ""
        Else
            'Get password in user not defined
            For Each strStringPiece In strStringPieces
                lngPosition = InStr(strStringPiece, "/pwd=")
                If lngPosition <> 0 Then
                    strPassword = Mid(strStringPiece, 6)
                    bPasswordFound = True
                End If
            Next
            If Not bPasswordFound Then Exit Function
        End If

        'Apply the user details
        VelvidexUser.UserID = strUserId
        VelvidexUser.UserPassword = strPassword

        'Command line successfully interpretted
        blnSuccess = True

        ' Return value
        GetCommandLineDetails = blnSuccess
    End Function

    Public Sub ExceptionHandler()
        Dim strMsg As String

        strMsg = "An error has occurred : " & Err.Description & " " & Err.Source
        MsgBox(strMsg, MsgBoxStyle.Critical, "WelleRio")
        ApplicationLogEntry(strMsg)

    End Sub

    Private Sub ApplicationLogEntry(ByVal strMessage As String)

        On Error GoTo ErrorHandler

        Dim eventLogger As New Diagnostics.EventLog
        Dim entryType As Diagnostics.EventLogEntryType = Diagnostics.EventLogEntryType.Error

        If Not Diagnostics.EventLog.SourceExists("Velvidex") Then
            Diagnostics.EventLog.CreateEventSource("Velvidex", "Application")
        End If

        eventLogger.Source = "Velvidex"
        eventLogger.Log = "Application"

        eventLogger.WriteEntry("Error : " & strMessage, entryType)

        Exit Sub

ErrorHandler:

    End Sub

    Public Function PopulatePersonCombo(ByVal cboPersonnel As ComboBox) As Boolean
        'Description:   Populate person combo box with reference table data
        'Parameters:    cboPersonnel
        'Returns:       Boolean: success indicator
        'Date:          02/07/08
        'Modified:      02/07/08

        On Error GoTo ErrorHandler

        Dim dsReferenceData As New DataSet
        Dim dtaReferenceData As DataTable
        Dim dtaTable As New DataTable
        Dim rowSelected As DataRow
        Dim roiArray() As DataRow
        Dim intCount As Integer

        'Copy the reference data
        dsReferenceData = modWelleRioXMLGeneral.dsReference.Copy()
        dtaReferenceData = dsReferenceData.Tables(0)

        'Add blank row
        rowSelected = dtaReferenceData.NewRow()
        rowSelected(0) = "0"
        rowSelected(1) = ""
        dtaReferenceData.Rows.Add(rowSelected)

        With dtaTable
            .Columns.Add("ID", Type.GetType("System.String"))
            .Columns.Add("Desc", Type.GetType("System.String"))
        End With
        roiArray = dtaReferenceData.Select(True, "Desc", DataViewRowState.CurrentRows)
        For intCount = 0 To roiArray.Length - 1
            rowSelected = dtaTable.NewRow
            rowSelected("ID") = roiArray(intCount).Item(0)
            rowSelected("Desc") = roiArray(intCount).Item(1)
            dtaTable.Rows.Add(rowSelected)
        Next intCount

        'Add information to combo box
        cboPersonnel.DataSource = dtaTable
        cboPersonnel.ValueMember = dtaTable.Columns(0).ToString
        cboPersonnel.DisplayMember = dtaTable.Columns(1).ToString
        cboPersonnel.SelectedIndex = 0

        'Tidy up
        dsReferenceData = Nothing

    Exit Function

ErrorHandler:
    ExceptionHandler()
    Exit Function
    End Function
    Public Function PopulateReferenceCombo(ByVal cboReference As ComboBox, ByVal strTableName As String, Optional ByRef bDisplayId As Boolean = False) As Boolean
        'Description:   Populate combo with supplied reference table data
        'Parameters:    cboReference       cboReference.Items
        '               strTableName        string: applicable table title
        'Returns:       Boolean: success indicator
        'Date:          09/12/07 
        'Modified:      04/09/10 - delete of MultiReference

        On Error GoTo ErrorHandler

        If strTableName = "mntRAGStatus" Or strTableName = "mntHMLFactor" Or strTableName = "mntRiskStatus" Or strTableName = "mntIssueStatus" Or strTableName = "mntActionStatus" Or strTableName = "mntInvolvement" Or strTableName = "mntContactType" Or strTableName = "mntExpectedPossible" Or strTableName = "mntWeekDays" Or strTableName = "mntFrequency" Or strTableName = "mntDays" Or strTableName = "mntMinutesStatus" Then
            PopulateStandardCombo(cboReference, strTableName, bDisplayId)
        Else
            If Not PopulateGeneralReferenceCombo(cboReference, strTableName, bDisplayId) Then Return False
        End If

        Return True

ErrorHandler:
        ExceptionHandler()
        Return False
    End Function
    Private Function PopulateStandardCombo(ByVal cboReference As ComboBox, ByVal strTableName As String, Optional ByRef bDisplayId As Boolean = False) As Boolean
        'Description:   Populate combo with standard data
        'Parameters:    cboReference       cboReference.Items
        '               strTableName        string: applicable table title
        'Returns:       Boolean: success indicator
        'Date:          05/08/2009
        'Modified:      04/09/10 - delete of MultiReference

        On Error GoTo ErrorHandler

        Dim dsReferenceData As New DataSet
        Dim dtaReferenceData As DataTable
        Dim lngCount As Integer
        Dim datPrepareRow As DataRow

        'Create the reference table
        dtaReferenceData = dsReferenceData.Tables.Add(strTableName)

        With dtaReferenceData
            .Columns.Add("ID", Type.GetType("System.String"))
            .Columns.Add("Text", Type.GetType("System.String"))
        End With

        'Set up relevant according to type
        Select Case strTableName
            Case "mntRAGStatus"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "R"
                datPrepareRow("Text") = "Red"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "A"
                datPrepareRow("Text") = "Amber"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "G"
                datPrepareRow("Text") = "Green"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntHMLFactor"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "H"
                datPrepareRow("Text") = "High"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "M"
                datPrepareRow("Text") = "Medium"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "L"
                datPrepareRow("Text") = "Low"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntRiskStatus"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "O"
                datPrepareRow("Text") = "Open"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "T"
                datPrepareRow("Text") = "Transf. to Issues"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "C"
                datPrepareRow("Text") = "Closed"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntIssueStatus"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "O"
                datPrepareRow("Text") = "Open"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "T"
                datPrepareRow("Text") = "Transf. from Risks"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "C"
                datPrepareRow("Text") = "Closed"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntActionStatus"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "O"
                datPrepareRow("Text") = "Open"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "C"
                datPrepareRow("Text") = "Closed"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntMinutesStatus"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "O"
                datPrepareRow("Text") = "Open"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "C"
                datPrepareRow("Text") = "Closed"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "P"
                datPrepareRow("Text") = "Pending Closure"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntInvolvement"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "F"
                datPrepareRow("Text") = "Full time"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "P"
                datPrepareRow("Text") = "Part time"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntContactType"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "O"
                datPrepareRow("Text") = "Office"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "M"
                datPrepareRow("Text") = "Mobile"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "E"
                datPrepareRow("Text") = "E-mail"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "F"
                datPrepareRow("Text") = "Fax"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntExpectedPossible"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "E"
                datPrepareRow("Text") = "Expected"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "P"
                datPrepareRow("Text") = "Possible"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntWeekDays"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "1"
                datPrepareRow("Text") = "Monday"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "2"
                datPrepareRow("Text") = "Tuesday"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "3"
                datPrepareRow("Text") = "Wednesday"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "4"
                datPrepareRow("Text") = "Thursday"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "5"
                datPrepareRow("Text") = "Friday"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "6"
                datPrepareRow("Text") = "Saturday"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "7"
                datPrepareRow("Text") = "Sunday"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "8"
                datPrepareRow("Text") = "TBC"
                dtaReferenceData.Rows.Add(datPrepareRow)
            Case "mntDays"
                For lngCount = 1 To 31
                    datPrepareRow = dtaReferenceData.NewRow
                    datPrepareRow("ID") = lngCount.ToString
                    datPrepareRow("Text") = lngCount.ToString
                    dtaReferenceData.Rows.Add(datPrepareRow)
                Next
            Case "mntFrequency"
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "D"
                datPrepareRow("Text") = "Daily"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "W"
                datPrepareRow("Text") = "Weekly"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "F"
                datPrepareRow("Text") = "Fortnightly"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "M"
                datPrepareRow("Text") = "Monthly"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "Q"
                datPrepareRow("Text") = "Quarterly"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "B"
                datPrepareRow("Text") = "Half yearly"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "A"
                datPrepareRow("Text") = "Annually"
                dtaReferenceData.Rows.Add(datPrepareRow)
                datPrepareRow = dtaReferenceData.NewRow
                datPrepareRow("ID") = "T"
                datPrepareRow("Text") = "TBC"
                dtaReferenceData.Rows.Add(datPrepareRow)
        End Select

        'Extra blank rows
        If strTableName = "mntHMLFactor" Then
            datPrepareRow = dtaReferenceData.NewRow
            datPrepareRow("ID") = "0"
            datPrepareRow("Text") = ""
            dtaReferenceData.Rows.Add(datPrepareRow)
        End If

        'Add information to combo box
        cboReference.DataSource = dtaReferenceData
        cboReference.ValueMember = dtaReferenceData.Columns(0).ToString
        cboReference.DisplayMember = dtaReferenceData.Columns(1).ToString
        cboReference.SelectedIndex = cboReference.Items.Count - 1

        Return True

ErrorHandler:
        ExceptionHandler()
        Return False
    End Function

    
    Public Function PopulateGeneralReferenceCombo(ByVal cboReference As ComboBox, ByVal strTableName As String, Optional ByRef bDisplayId As Boolean = False) As Boolean
        'Description:   Populate combo with reference table data
        'Parameters:    cboReference       cboReference.Items
        '               strTableName        string: applicable table title
        'Returns:       Boolean: success indicator
        'Date:          09/12/07 
        'Modified:      02/07/08 - change to use Xml datasets.
        '               22/05/09 - ensure combo values are always sorted.
        '               04/09/10 - delete of MultiReference

        On Error GoTo ErrorHandler

        Dim dsReferenceData As New DataSet
        Dim dtaReferenceData As DataTable
        Dim rowSelected As DataRow

        dsReferenceData = modWelleRioXMLGeneral.dsReference.Copy()

        'Select the required table
        dtaReferenceData = dsReferenceData.Tables(strTableName)
        If bDisplayId Then
            For Each rowSelected In dtaReferenceData.Rows
                rowSelected(1) = rowSelected(0).ToString & " - " & rowSelected(1).ToString
            Next
        End If

        'Add blank row
        rowSelected = dtaReferenceData.NewRow
        rowSelected(0) = "0"
        rowSelected(1) = ""
        dtaReferenceData.Rows.Add(rowSelected)

        'Add information to combo box
        cboReference.DataSource = dtaReferenceData
        cboReference.ValueMember = dtaReferenceData.Columns(0).ToString
        cboReference.DisplayMember = dtaReferenceData.Columns(1).ToString
        cboReference.SelectedIndex = cboReference.Items.Count - 1

        'Tidy up
        dsReferenceData = Nothing

        Return True

ErrorHandler:
        ExceptionHandler()
        Return False
    End Function

    Public Function GetReferenceText(ByVal strItem As String, ByVal strTableName As String, Optional ByVal bIncludeID As Boolean = False, Optional ByVal intAdditionalFormat As Integer = 0) As Object
        'Description:   Retrieves a code descriptor from reference tables
        'Parameters:    strItem: code
        '               strTableName
        '               bIncludeID: if true, Item is prefixed by ID
        '               intAdditionalFormat - 0: None
        '                                     1: If table is Personnel, return 'Initial' then 'Surname'
        'Returns:       descriptor
        'Date:          22/10/02
        'Amended        09/12/07 - update to use new reference data table
        '               02/07/08 - change to use Xml data set.
        '               25/02/09 - code conversions if strTableName not supplied in mntReference.
        '               05/08/09 - use embedded code instead of calling Multi combo.
        '               04/09/10 - delete of MultiReference

        On Error GoTo ErrorHandler

        Dim strResult As String
        Dim dsReferenceData As DataSet
        Dim dtaReferenceData As DataTable
        Dim rowSelected As DataRow
        Dim strNames As String

        strResult = strItem
        Select Case strTableName
            Case "mntPriorityStatus"
                Select Case strItem
                    Case "L"
                        strResult = "Low"
                    Case "M"
                        strResult = "Medium"
                    Case "H"
                        strResult = "High"
                End Select
                If strResult = "0" Then strResult = ""
                Return strResult
            Case "mntRAGStatus"
                Select Case strItem
                    Case "G"
                        strResult = "Green"
                    Case "A"
                        strResult = "Amber"
                    Case "R"
                        strResult = "Red"
                End Select
                Return strResult
            Case "mntFrequency"
                Select Case strItem
                    Case "D"
                        strResult = "Daily"
                    Case "W"
                        strResult = "Weekly"
                    Case "F"
                        strResult = "Fortnightly"
                    Case "M"
                        strResult = "Monthly"
                    Case "Q"
                        strResult = "Quarterly"
                    Case "B"
                        strResult = "Half yearly"
                    Case "A"
                        strResult = "Annually"
                End Select
                If strResult = "0" Then strResult = ""
                Return strResult
            Case "mntRiskStatus"
                Select Case strItem
                    Case "O"
                        strResult = "Open"
                    Case "C"
                        strResult = "Closed"
                    Case "T"
                        strResult = "Transf. to Issues"
                End Select
                If strResult = "0" Then strResult = ""
                Return strResult
            Case "mntIssueStatus"
                Select Case strItem
                    Case "O"
                        strResult = "Open"
                    Case "C"
                        strResult = "Closed"
                    Case "T"
                        strResult = "Transf. from Risks"
                End Select
                If strResult = "0" Then strResult = ""
                Return strResult
            Case "mntMinutesStatus"
                Select Case strItem
                    Case "O"
                        strResult = "Open"
                    Case "C"
                        strResult = "Closed"
                    Case "P"
                        strResult = "Pending Closure"
                End Select
                If strResult = "0" Then strResult = ""
                Return strResult
        End Select

        'Get a copy of the reference data
        dsReferenceData = modWelleRioXMLGeneral.dsReference.Copy()

        'Select the required table
        dtaReferenceData = dsReferenceData.Tables(strTableName)
        If dtaReferenceData Is Nothing Then
            strResult = strItem
            Return strResult
        End If

        'Get the data item
        For Each rowSelected In dtaReferenceData.Rows
            If rowSelected(0).ToString = strItem Then
                strResult = rowSelected(1).ToString
                If bIncludeID Then
                    strResult = strItem & " - " & strResult
                End If
                If intAdditionalFormat = 0 Then Exit For
                If strTableName = "mntPersonnel" Then
                    'Parse from 'Surname, Forenames' to 'Forenames Surname'
                    strNames = strResult
                    strResult = Trim(GetStringPiece(strNames, 2, ",")) & " " & GetStringPiece(strNames, 1, ",")
                End If
                Exit For
            End If
        Next

        'Tidy up
        dsReferenceData = Nothing

        If strResult = "0" Then strResult = ""
        Return strResult

ErrorHandler:

        Return strItem
    End Function
    Public Function GetPersonFromMailAddress(ByVal strEmailAddress As String) As String
        'Description:   Retrieves the associated person from email address
        'Parameters:    strEmail: email address
        'Returns:       ID
        'Date:          05/03/2013
        'Amended        

        On Error GoTo ErrorHandler

        Dim strResult As String
        Dim dsReferenceData As DataSet
        Dim dtaReferenceData As DataTable
        Dim rowSelected As DataRow
        Dim lngId As Integer

        'Get a copy of the reference data
        dsReferenceData = modWelleRioXMLGeneral.dsReference.Copy()

        'Select the required table
        dtaReferenceData = dsReferenceData.Tables("mntPersonnel")

        'Get the data item
        For Each rowSelected In dtaReferenceData.Rows
            If rowSelected("Email").ToString = strEmailAddress Then
                lngId = CInt(IIf(IsNumeric(rowSelected("ID").ToString), rowSelected("ID").ToString, 0))
                Exit For
            End If
        Next

        'Tidy up
        dsReferenceData = Nothing

        Return CStr(lngId)

ErrorHandler:

        Return ""
    End Function
    
    Public Function GetPersonnelCost(ByVal strItem As String) As Decimal
        'Description:   retrieve the person internal rate 
        'Parameters:    strItem: person id
        'Returns:       standard retrieval routine
        'Date:          14/02/06
        'Amended        02/07/08 - change to use Xml dataset routine.

        On Error GoTo ErrorHandler

        GetPersonnelCost = 0

        Dim dsReferenceData As DataSet
        Dim dtaReferenceData As DataTable
        Dim rowSelected As DataRow

        'Get a copy of the reference data
        dsReferenceData = modWelleRioXMLGeneral.dsReference.Copy()

        'Select the required table
        dtaReferenceData = dsReferenceData.Tables("mntPersonnel")

        'Get the data item
        For Each rowSelected In dtaReferenceData.Rows
            If rowSelected("ID").ToString = strItem Then
                GetPersonnelCost = IIf(IsNumeric(rowSelected("Rate").ToString), rowSelected("Rate").ToString, 0)
                Exit For
            End If
        Next

        'Tidy up
        dsReferenceData = Nothing

        Exit Function

ErrorHandler:

        Exit Function
    End Function
    Public Function GetPersonReportInitials(ByVal strItem As String, Optional ByVal bReturnBlank As Boolean = False) As String
        'Description:   retrieve the person report initials 
        '               By default, if this is not set-up, the routine will set to Forenames               
        'Parameters:    strItem: person id
        '               bReturnBlank: if true, and no initials specified, blank will be returned.
        'Returns:       initials
        'Date:          05/03/13
        'Amended        

        On Error GoTo ErrorHandler

        GetPersonReportInitials = ""

        Dim strResult As String = ""
        Dim dsReferenceData As DataSet
        Dim dtaReferenceData As DataTable
        Dim rowSelected As DataRow

        'Get a copy of the reference data
        dsReferenceData = New DataSet
        dsReferenceData = modWelleRioXMLGeneral.dsReference.Copy()

        'Select the required table
        dtaReferenceData = dsReferenceData.Tables("mntPersonnel")

        'Get the data item
        For Each rowSelected In dtaReferenceData.Rows
            If rowSelected("ID").ToString = strItem Then
                strResult = Trim(rowSelected("Initials").ToString)
                If strResult <> "" Or bReturnBlank Then Exit For
                strResult = GetReferenceText(strItem, "mntPersonnel", False, 1)
                Exit For
            End If
        Next

        'Tidy up
        dsReferenceData = Nothing

        GetPersonReportInitials = strResult

        Exit Function

ErrorHandler:
        GetPersonReportInitials = strResult
        Exit Function
    End Function
    Public Function GetDocumentExtension(ByVal strFile As String) As String
        'Description:   Returns document type from file name
        'Parameters:    strFile: full name of file
        'Returns:       string
        'Date:          8/2/02
        'Modified:      

        Dim intLength As Integer
        Dim intPosition As Integer
        Dim lngPosition As Integer
        Dim strDocType As String

        'Check for a valid file
        If strFile <> "" Then

            'Get the extension position
            For intPosition = 1 To Len(strFile)
                If Mid(strFile, intPosition, 1) = "." Then lngPosition = intPosition
            Next

            'Extract the extension
            strDocType = Mid(strFile, lngPosition + 1, Len(strFile) - lngPosition)
            Select Case LCase(strDocType)
                Case "doc"
                    strDocType = "Word Document"
                Case "mdb"
                    strDocType = "Access Database"
                Case "xls"
                    strDocType = "Excel Worksheet"
                Case "ppt", "pps"
                    strDocType = "PowerPoint"
                Case "mpp"
                    strDocType = "MS Project Document"
                Case "txt"
                    strDocType = "Text Document"
                Case Else
                    strDocType = strDocType & " File"
            End Select
            GetDocumentExtension = strDocType
        End If

    End Function
    Public Sub ColumnClick(ByVal lvwSelect As ListView, ByVal ColumnHeader As Integer, Optional ByVal bDate As Boolean = False, Optional ByVal intSpecialSort As Integer = 0)
        'Description:   handles the sorting of the column data.
        'Parameters:    lvwSelect: listview control
        '               ColumnHeader: column selected
        '               bDate: true if column is an inverse date type
        '               intSpecialSort: 1 = text and number
        '                               2 = Action Update
        'Returns:       none
        'Modified:      19/04/02 - change to use ColumnSorter Module
        '               22/09/02 - change to add optional sort type for dates so that descending is done before ascending.
        '                             this is by default
        '               20/01/03 - change to turn off sorting for actions list
        '               15/09/04 - change to incorporate special sort for text/number
        '               12/09/03 - change to reset columns visibility after list building
        '               15/01/06 - change to turn off sorting for both actions lists (main and tree select)

        Dim intCol As Integer
        
        If Not (lvwSelect Is Nothing) Then

            'Don't sort Actions list
            If lvwSelect.Name = "lvwActionsList" Then
                Exit Sub
            End If

            intCol = IIf(IsNumeric(lvwSelect.Tag), lvwSelect.Tag, 1)
            If intCol = 1 Then intCol = 2 Else intCol = 1

            If bDate Then
                lvwSelect.ListViewItemSorter = New ListViewItemComparer(ColumnHeader, intCol, True, 0, False)
            Else
                lvwSelect.ListViewItemSorter = New ListViewItemComparer(ColumnHeader, intCol, False, intSpecialSort, False)
            End If
            lvwSelect.Sort()

            'Set column sort order to new setting
            lvwSelect.Tag = intCol
        End If

    End Sub
    Public Function DragDropAllowed(ByVal ndStart As TreeNode, ByVal ndDrop As TreeNode) As Boolean
        'Description:   Determines if the Drop node is of a different code to the start node.
        'Parameters:    ndStart, ndDrop: tree noce objects
        'Returns:       boolean
        'Date:          12/2/02  

        While ndDrop IsNot Nothing

            'Check if it is the drag node
            If ndDrop Is ndStart Then
                Return False
            End If

            ndDrop = ndDrop.Parent
        End While

        Return True

    End Function
    Public Sub FindTreeNode(ByVal tvwSelected As TreeView, ByVal tnParentNode As TreeNode, ByVal strNodeID As String, ByRef bNodeFound As Boolean)
        'Description:   Finds a given node in the tree
        'Parameters:    tvwSelect: tree view
        '               tnParentNode: current node being checked
        '               strNodeId: node id to be matched
        '               bNodeFound: true is match found (passed by reference)
        'Modified:      27/02/02 - remodelled
        '               20/02/06 - change to remember the selected node prior to seek and reset after processing
        '               13/06/07 - set global node id

        Dim tnTree As TreeNode
        Dim bCurrentCancelState As Boolean

        'Save state
        bCurrentCancelState = mbTreeviewCancelSelect
        mbTreeviewCancelSelect = True

        'Check if initial node is being selected and if so update and exit
        If strNodeID = tnRootNode.Tag Then
            bNodeFound = True
            tvwSelected.SelectedNode = tnRootNode
            tvwSelected.SelectedNode.EnsureVisible()
            mstrCurrentTagID = tnRootNode.Tag
            mbTreeviewCancelSelect = bCurrentCancelState
            Exit Sub
        End If

        'Process current node 
        For Each tnTree In tnParentNode.Nodes

            FindTreeNode(tvwSelected, tnTree, strNodeID, bNodeFound)

            If tnTree.Tag = strNodeID Then
                bNodeFound = True
                tvwSelected.SelectedNode = tnTree
                tvwSelected.SelectedNode.EnsureVisible()
                mstrCurrentTagID = tnTree.Tag
                Exit For
            End If
        Next

        'Restore
        mbTreeviewCancelSelect = bCurrentCancelState

    End Sub
    Public Sub SelectFormFindTreeNode(ByVal tvwSelected As TreeView, ByVal tnParentNode As TreeNode, ByVal strNodeID As String, ByRef bNodeFound As Boolean)
        'Description:   Finds a given node in the select programme, project or organisation form tree
        'Parameters:    tvwSelect: tree view
        '               tnParentNode: current node being checked
        '               strNodeId: node id to be matched
        '               bNodeFound: true is match found (passed by reference)
        'Modified:      27/02/02 - remodelled

        Dim tnTree As TreeNode

        'Check if initial node is being selected and if so update and exit
        If strNodeID = tnRootNode.Tag Then
            bNodeFound = True
            tvwSelected.SelectedNode = tnRootNode
            tvwSelected.SelectedNode.EnsureVisible()
            Exit Sub
        End If

        'Process current node 
        For Each tnTree In tnParentNode.Nodes
            SelectFormFindTreeNode(tvwSelected, tnTree, strNodeID, bNodeFound)

            If tnTree.Tag = strNodeID Then
                bNodeFound = True
                tvwSelected.SelectedNode = tnTree
                tvwSelected.SelectedNode.EnsureVisible()
                Exit For
            End If
        Next
    End Sub
    Public Function AddTreeNode(ByVal tvwSelected As TreeView, ByVal strParentNodeID As String, ByVal strNodeID As String, ByVal strNodeText As String, ByVal bSelectNode As Boolean) As Boolean
        'Description:   Adds a node to the Treeview
        'Parameters:    tvwSelect: treeview control
        '               strParentNodeId: node id that the new node will be added to
        '               strNodeId: node id to be added to the treeview
        '               strNodeText: string- text to be used as the node text
        '               bSelectNode: if true, the added node will be selected and the current tag updated
        'Returns:       boolean
        'Modified:      29/02/02 - add flag to allow new node selection
        '               20/02/06 - change to latest common tree select functions
        '               13/06/07 - update current tag id
        '               18/05/09 - remedial icon code when a Task is added within a Minute.

        Dim nodAdd As TreeNode
        Dim nodSelect As TreeNode

        Dim intNodeImage As Integer = 0
        Dim intSelectImage As Integer = 1
        Dim bFlag As Boolean = False

        'Find the parent tree node
        FindTreeNode(tvwSelected, tnRootNode, strParentNodeID, bFlag)

        Dim strTypeCode As String
        nodSelect = tvwSelected.SelectedNode
        If bFlag AndAlso Not IsNothing(nodSelect) Then

            'Add tree node
            nodAdd = nodSelect.Nodes.Add(strNodeText)

            'Get appropriate images
            strTypeCode = Microsoft.VisualBasic.Left(strNodeID, 2)
            Select Case strTypeCode
                Case "PG"
                    intNodeImage = 2
                    intSelectImage = 3
                Case "PJ"
                    intNodeImage = 4
                    intSelectImage = 5
                Case "PI"
                    intNodeImage = 6
                    intSelectImage = 7
                Case "PP", "PM", "SP", "MS"
                    intNodeImage = 8
                    intSelectImage = 9
                Case "PX"
                    intNodeImage = 2
                    intSelectImage = 3
            End Select

            With nodAdd
                .ImageIndex = intNodeImage
                .SelectedImageIndex = intSelectImage

                'Set the code as tag
                .Tag = strNodeID
            End With

            'Set node for a required selection event
            If bSelectNode Then
                mbTreeviewCancelSelect = True
                tvwSelected.SelectedNode = nodAdd
                nodAdd.EnsureVisible()
                mstrCurrentTagID = strNodeID
                mbTreeviewCancelSelect = False
            End If

            AddTreeNode = True

        End If

    End Function
    Public Function MoveTreeNode(ByVal tvwSelected As TreeView, ByVal strPreviousParentNode As String, ByVal strNewParentNode As String, ByVal strNodeTag As String, ByVal bSelectNode As Boolean) As Boolean
        'Description:   Moves a node to Treeview
        'Parameters:    tvwSelect: treeview control
        '               strPreviousParentNode: parent id that the existing node is deleted from
        '               strNewParentNode: parent id that the existing node is added to
        '               strNodeTag: node tag to be moved
        '               bSelectNode: if true, the added node will be selected and the current tag updated
        'Returns:       boolean
        'Date:          20/03/06
        'Modified:      

        Dim ndAdd As TreeNode
        Dim ndSelect As TreeNode
        Dim ndParent As TreeNode

        Dim datFrom As Date
        Dim intNodeImage As Integer = 0
        Dim intSelectImage As Integer = 1
        Dim bFlag As Boolean = False

        'Suppress selection during Move
        mbTreeviewCancelSelect = True

        'Clone node
        Try

            'Whilst node is selected it is deleted in current parent folder
            FindTreeNode(tvwSelected, tnRootNode, strNodeTag, bFlag)
            ndSelect = tvwSelected.SelectedNode
            If bFlag AndAlso Not IsNothing(ndSelect) Then

                'Cloned Node
                ndAdd = ndSelect.Clone()

                'New parent must exist before the original is removed
                bFlag = False
                FindTreeNode(tvwSelected, tnRootNode, strNewParentNode, bFlag)
                If Not bFlag Then
                    mbTreeviewCancelSelect = False
                    Exit Function
                End If
                ndParent = tvwSelected.SelectedNode

                'Original removed
                ndSelect.Remove()

                'Whilst node is deselected it is added to new parent folder
                Try
                    'Add tree node
                    ndParent.Nodes.Add(ndAdd)
                Catch
                    mbTreeviewCancelSelect = False
                    Exit Function
                End Try
            Else
                mbTreeviewCancelSelect = False
                Exit Function
            End If
        Catch
            mbTreeviewCancelSelect = False
            Exit Function
        End Try

        'Set node for a required selection event
        If bSelectNode Then
            tvwSelected.SelectedNode = ndAdd
            ndAdd.EnsureVisible()
            mstrCurrentTagID = strNodeTag
        End If

        'Release block
        mbTreeviewCancelSelect = False

        MoveTreeNode = True

    End Function
    Public Function CheckItemParentage(ByVal strItemType As String, ByVal strItemID As String, ByVal strCurrentSelectionType As String, ByVal strCurrentSelectionID As String, ByVal TreeView As TreeView, ByVal TreeNode As TreeNode) As Boolean
        'Description:   given an item and the current selection, determines if the item is already assigned to the selection
        'Parameters:    strItemType: prg, prj or org
        '               strItemId
        '               strCurrentSelectionType
        '               strCurrentSelectionId
        'Returns:       Boolean
        'Date:          07/07/02

        'Member variables
        Dim bFoundDupe As Boolean

        'Save current selection type
        Select Case strCurrentSelectionType
            Case "OR"
                If strCurrentSelectionID = 1 Then
                    'If object is a Global organisation then return as true
                    CheckItemParentage = True
                Else
                    'Check if the item is already in the current selection
                    bFoundDupe = False
                    CheckChildNode(TreeView, TreeNode, strItemType & strItemID, bFoundDupe)
                    CheckItemParentage = bFoundDupe
                End If
        End Select

    End Function
    Private Sub CheckChildNode(ByVal tvwSelected As TreeView, ByVal tnParentNode As TreeNode, ByVal strNodeID As String, ByRef bNodeFound As Boolean)
        'Description:   Finds a given node within the child nodes of current folder
        'Parameters:    tvwSelect: tree view
        '               tnParentNode: current node being checked
        '               strNodeId: node id to be matched
        '               bNodeFound: true is match found (passed by reference)
        'Modified:      27/02/02

        Dim tnTree As TreeNode

        'Check if initial node is being selected and if so update and exit
        If strNodeID = tnRootNode.Tag Then
            bNodeFound = True
            Exit Sub
        End If

        'Process current node 
        For Each tnTree In tnParentNode.Nodes
            CheckChildNode(tvwSelected, tnTree, strNodeID, bNodeFound)

            If tnTree.Tag = strNodeID Then
                bNodeFound = True
                Exit For
            End If
        Next
    End Sub
    Public Function QueryString(ByVal MyString As String) As String
        'Description:   Substitute any quotes with double quotes to stop errors in
        '               SQL insert statements.  Add leading and trailing quotes.
        'Parameters:    MyString: String to be edited
        'Returns:       guaranteed variable
        'Date:          19/07/02
        'Modified:        

        Dim lngPos As Integer

        lngPos = InStr(MyString, "'")

        Do While lngPos <> 0
            MyString = Left(MyString, lngPos - 1) & "''" & Mid(MyString, lngPos + 1)

            lngPos = lngPos + 2

            lngPos = InStr(lngPos, MyString, "'")
        Loop

        QueryString = "'" & MyString & "'"

    End Function
    Public Function GetStringPiece(ByVal strString As String, ByVal intPos As Integer, Optional ByVal strDelim As String = "*") As String
        'Description:   Returns the piece of the supplied string whose position is given as a parameter.
        'Parameters:    strString: source string
        '               intPos:    position of piece required
        'Returns:       piece in string as defined by delimeters
        'Date:          20/02/02
        'Modified:       16/09/02 - change to add delimiter as an option.

        Dim intCounter As Integer

        GetStringPiece = ""
        For intCounter = 1 To intPos

            If InStr(strString, strDelim) <> 0 Then
                GetStringPiece = Microsoft.VisualBasic.Left(strString, InStr(strString, strDelim) - 1)
                strString = Mid(strString, InStr(strString, strDelim) + 1, Len(strString))
            Else
                GetStringPiece = strString
                strString = ""
            End If
        Next

    End Function
    Public Function GetStringCount(ByVal strString As String, Optional ByVal strDelim As String = "*") As Integer
        'Description:   Returns the number of pieces in the supplied string.
        'Parameters:    strString: source string
        'Returns:       integer: piece count
        'Date:          29/06/02
        'Modified:      16/09/02

        Dim intCounter As Integer
        Dim intPieces As Integer
        Dim strChar As String

        intCounter = 0
        intPieces = 1

        For intCounter = 1 To Len(strString)
            strChar = Mid(strString, intCounter, 1)
            If strChar = strDelim Then intPieces = intPieces + 1
        Next

        GetStringCount = intPieces

    End Function
    Public Function GetDatabaseParameters() As Boolean
        'Description:   Runs a seach for the database extraction key in the mntConfiuration
        'Returns:       licence key stored in mstrKey global variable
        'Date:          11/02/07  
        'Modified:      08/10/2009 - delete of Licence details from database.

        On Error GoTo ErrorHandler

        Dim dtsSearchItem As New DataSet
        Dim row As DataRow
        Dim strSQL As String
        Dim RequiredVersionKey As String
        Dim strActaulVersion As String
        Dim strMajor As String
        Dim strMinor As String

        'Get required database version
        strMajor = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString
        strMinor = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString
        RequiredVersionKey = strMajor & "." & strMinor

        'Select appropriate record for reference data
        strSQL = "SELECT * FROM mntConfiguration"

        'Launch function
        If Not GetDataSet(dtsSearchItem, strSQL) Then
            MsgBox("Application cannot continue due to database connection problems.", MsgBoxStyle.Critical, "WelleRio")
            Return False
        End If

        'Populate relevant variables
        With dtsSearchItem
            If .Tables.Count > 0 Then
                If .Tables(0).Rows.Count > 0 Then
                    row = .Tables(0).Rows(0)

                    'Configuration record selected
                    mstrLicenceKey = row("mntLicenceKey").ToString
                    mstrLicenceCompany = row("mntLicenceCompany").ToString
                    strActaulVersion = row("mntDatabaseVersion").ToString
                    mbSubProgProjects = CBool(IIf(row("mntSubProgProjects").ToString = "1", True, False))

                End If
            End If
        End With

        'Check that the database and executable versions are compatible
        If mstrLicenceKey = "" Then
            MsgBox("Application cannot continue due to licence key problems [LK092].", MsgBoxStyle.Critical, "WelleRio")
            GetDatabaseParameters = False
        ElseIf strActaulVersion = RequiredVersionKey Then
            GetDatabaseParameters = True
        Else
            MsgBox("Application cannot continue due to a database / executable version conflict.", MsgBoxStyle.Critical, "WelleRio")
            GetDatabaseParameters = False
        End If

        'Tidy up
        dtsSearchItem.Dispose()
        dtsSearchItem = Nothing

        Exit Function

ErrorHandler:
        MsgBox("Application cannot continue due to database configuration file problems.", MsgBoxStyle.Critical, "WelleRio")
        Return False

    End Function
    Public Function GetUsersDatabaseDetails() As Boolean
        'Description:   Obtains the users passwords etc from the database
        'Returns:       password in VelvidexUser object.
        'Date:          30/08/07
        'Modified:      04/02/09 - clear current user details before selection
        '               31/05/12 - Launches 'Minutes & Actions' if 'Documents and Issues' user is detected

        On Error GoTo ErrorHandler

        Dim dtsSearchItem As New DataSet
        Dim row As DataRow
        Dim strSQL As String
        Dim strUserId As String
        Dim strPasswordVariable As String = ""
        Dim strUserName As String = ""
        Dim strUserAccess As String

        'Get the passwords
        strPasswordVariable = ""
        If VelvidexUser.UserID = "" Then VelvidexUser.UserID = "1"

        'Get password for user
        strUserId = CStr(Val(VelvidexUser.UserID))
        strSQL = "SELECT *,(SELECT COUNT(*) FROM mntUser WHERE mntUserDisabled = 0) AS UserCount FROM mntUser WHERE mntUserID = " & strUserId

        'Launch function
        If Not GetDataSet(dtsSearchItem, strSQL) Then
            MsgBox("Application cannot continue due to database connection problems.", MsgBoxStyle.Critical, "WelleRio")
            Return False
        End If

        'Populate relevant variables
        strUserName = ""
        With dtsSearchItem
            If .Tables.Count > 0 Then
                If .Tables(0).Rows.Count > 0 Then
                    row = .Tables(0).Rows(0)
                    strUserName = row("mntUserName").ToString
                    strPasswordVariable = row("mntUserPassword").ToString
                    strUserAccess = row("mntUserAccess").ToString

                    'Save the user details
                    VelvidexUser.UserName = strUserName
                    VelvidexUser.UserAccess = Val(strUserAccess)
                    If VelvidexUser.UserAccess = 2 Then mbReadOnly = True

                    'Get associated restrictions
                    VelvidexUser.UserProgrammes = ""
                    VelvidexUser.UserProjects = ""
                    VelvidexUser.UserOrganisations = ""
                    VelvidexUser.UserLevel = CInt(IIf(row("mntUserLevel").ToString = "0", 0, 1))
                    mbLevelRestrictions = CBool(IIf(VelvidexUser.UserLevel = 0, False, True))
                    mintCurrentUsers = Val(row("UserCount").ToString) - 1
                End If
            End If
        End With

        'Tidy up
        dtsSearchItem.Dispose()
        dtsSearchItem = Nothing

        'Check for a user object
        If strUserName = "" Then
            MsgBox("User details not recognised.", MsgBoxStyle.Critical, "WelleRio")
            Return False
        End If
        'Check that the password is correct unless running the Single user version
        If Not mbSingleUser Then
            If strPasswordVariable <> VelvidexUser.UserPassword Then
                MsgBox("User details not recognised.", MsgBoxStyle.Critical, "WelleRio")
                Return False
            End If
        End If

        Return True

ErrorHandler:
        Return False
    End Function
    Public Sub CheckLicenceDetails()
        'Description:   Checks the licence key details and sets the licence failure indicator and message

        Dim datExpiry As Date
        Dim datStart As Date
        Dim datToday As Date
        Dim lngDaysLeft As Integer
        Dim intPeriod As Integer
        Dim strStart As String
        Dim strVersion As String

        mbLicenceFailure = False
        If mstrLicenceKey = "NONE" Then
            mstrCurrentMessage = "NONE"
            mbLicenceFailure = True
            Exit Sub
        End If

        'Get the licence details
        intPeriod = modCryptography.GetLicencePeriod(mstrLicenceKey)
        strStart = modCryptography.GetLicenceStart(mstrLicenceKey)
        strVersion = modCryptography.GetLicenceVersion(mstrLicenceKey)
        mintLicenceUsers = modCryptography.GetLicenceUsers(mstrLicenceKey)

        'Initialise the licence start if not yet set
        If strStart = "XX/XX/XX" Then
            If Not modCryptography.InitialiseLicenceStart() Then
                mstrCurrentMessage = "Could not initialise your licence key details."
                mbLicenceFailure = True
                Exit Sub
            End If
            strStart = Format(Date.Today, "yy/MM/dd")
        End If
        If Not IsDate(strStart) Then
            mbLicenceFailure = True
            Exit Sub
        End If
        datStart = CDate(strStart)

        'Check the user limit
        If mintLicenceUsers <> 0 AndAlso mintCurrentUsers > mintLicenceUsers Then
            mstrCurrentMessage = "The current licenced user limit has been exceeded. Please refer to the User Maintenance module."
            mbLicenceFailure = True
            Exit Sub
        End If
        If intPeriod = 0 Or datStart = Date.MinValue Then
            mstrCurrentMessage = "The licence key for this software is invalid or could not be located."
            mbLicenceFailure = True
            Exit Sub
        End If
        If strVersion = "" Or IsNumeric(strVersion) Then
            mstrCurrentMessage = "The licence version key for this software is invalid or could not be located."
            mbLicenceFailure = True
            Exit Sub
        End If

        'Unlimited licence period
        If intPeriod = 9999 Then
            mbLicenceCheckOn = False
            mbLicenceFailure = False
            Exit Sub
        End If

        'Check the licence period
        datExpiry = DateAdd(DateInterval.Day, intPeriod, datStart)
        datToday = Date.Today
        lngDaysLeft = CInt(DateDiff(DateInterval.Day, datToday, datExpiry))
        If lngDaysLeft < 1 Then
            mstrCurrentMessage = "You have exceeded the initial license period for this software."
            mbLicenceFailure = True
        End If

    End Sub
    Public Function FormatSingleLineDisplay(ByVal strText As String) As String
        'Description:   Removes line breaks so that text can be displayed on a single line

        strText = Replace(strText, ControlChars.Cr, " ")
        strText = Replace(strText, ControlChars.Lf, "")
        FormatSingleLineDisplay = strText

    End Function
    Public Function FormatDate(ByVal datDate As Date, Optional ByVal intType As Integer = 0) As String
        'Description:   Formats a date according to the regional setting
        'Parameters:    datDate: date to be formatted
        '               intType: format required

        Dim strResult As String
        Dim strDay As String

        If datDate = Date.MinValue Then
            FormatDate = ""
        Else
            Select Case mstrRegionalSetting
                Case "en-US"
                    Select Case intType
                        Case 0
                            strResult = Format(datDate, "M/d/yyyy")
                        Case 1
                            strResult = Format(datDate, "M/d/yyyy HH:mm")
                        Case 2
                            strResult = Format(datDate, "yyyyMMdd")
                        Case 3
                            strResult = Format(datDate, "M/d/yyyy HH:00")
                        Case 4
                            strDay = Format(datDate, "%d")
                            strDay = strDay & GetDateOrdinal(CInt(Val(strDay)))
                            strResult = Format(datDate, "MMMM yyyy")
                            strResult = strDay & Space(1) & strResult
                        Case 5
                            strResult = LCase(Replace(Format(datDate, "h:mm tt"), " ", ""))
                        Case 6
                            strResult = Format(datDate, "HH:mm")
                        Case 7
                            strResult = Format(datDate, "yyyy/MM/dd")
                        Case 8
                            strResult = Format(datDate, "HH:mm:ss")
                    End Select
                Case Else
                    Select Case intType
                        Case 0
                            strResult = Format(datDate, "dd/MM/yyyy")
                        Case 1
                            strResult = Format(datDate, "dd/MM/yyyy HH:mm")
                        Case 2
                            strResult = Format(datDate, "yyyyMMdd")
                        Case 3
                            strResult = Format(datDate, "dd/MM/yyyy HH:00")
                        Case 4
                            strDay = Format(datDate, "%d")
                            strDay = strDay & GetDateOrdinal(CInt(Val(strDay)))
                            strResult = Format(datDate, "MMMM yyyy")
                            strResult = strDay & Space(1) & strResult
                        Case 5
                            strResult = LCase(Replace(Format(datDate, "h:mm tt"), " ", ""))
                        Case 6
                            strResult = Format(datDate, "HH:mm")
                        Case 7
                            strResult = Format(datDate, "yyyy/MM/dd")
                        Case 8
                            strResult = Format(datDate, "HH:mm:ss")
                    End Select
            End Select
            FormatDate = strResult
        End If

    End Function
    Public Function GetDateOrdinal(ByVal intNumber As Integer) As String
        'Description:   Returns the ordinal suffix of a day number

        If (intNumber Mod 100) \ 10 <> 1 Then
            If intNumber Mod 10 = 1 Then
                Return "st"
            End If
            If intNumber Mod 10 = 2 Then
                Return "nd"
            End If
            If intNumber Mod 10 = 3 Then
                Return "rd"
            End If
            Return "th"
        End If
        Return "th"

    End Function
    Public Sub PopulateReferenceData()
        'Description:   Loads the reference data and clears the parent tree

        Cursor.Current = Cursors.WaitCursor
        PopulateReferenceDataSet()
        ClearCurrentParentTree()
        Cursor.Current = Cursors.Default

    End Sub
    Public Function PopulateReferenceDataSet() As Boolean
        'Description:   Builds the reference data set from the personnel table

        Dim dtaSource As New DataTable
        Dim dtaReference As DataTable
        Dim intTables As Integer
        Dim rowNew As DataRow
        Dim rowSource As DataRow
        Dim strSql As String
        Dim strTableName As String
        Dim strTables(3) As String

        intTables = 4
        strTableName = "mntPersonnel"
        modWelleRioXMLGeneral.dsReference = New DataSet
        modWelleRioXMLGeneral.dsReference.Namespace = "VelvidexDataReference"

        'Create the personnel table
        dtaReference = Nothing
        dtaReference = modWelleRioXMLGeneral.dsReference.Tables.Add(strTableName)
        With dtaReference
            .Columns.Add("ID", Type.GetType("System.String"))
            .Columns.Add("Desc", Type.GetType("System.String"))
            .Columns.Add("Disabled", Type.GetType("System.String"))
            .Columns.Add("Rate", Type.GetType("System.Decimal"))
            .Columns.Add("Email", Type.GetType("System.String"))
            .Columns.Add("Initials", Type.GetType("System.String"))
        End With

        'Get the personnel data
        strSql = "SELECT * FROM " & strTableName
        dtaSource = Nothing
        dtaSource = New DataTable
        GetDataTableGeneral(dtaSource, strSql)

        'Copy the rows
        dtaReference.Rows.Clear()
        For Each rowSource In dtaSource.Rows
            rowNew = dtaReference.NewRow
            rowNew("ID") = rowSource("mntPersonID").ToString
            rowNew("Desc") = rowSource("mntPersonSurname").ToString & ", " & rowSource("mntPersonForenames").ToString
            rowNew("Rate") = IIf(IsNumeric(rowSource("mntPersonInternalRate").ToString), rowSource("mntPersonInternalRate").ToString, 0)
            rowNew("Email") = rowSource("mntPersonEmail").ToString
            rowNew("Initials") = rowSource("mntPersonReportInitials").ToString
            dtaReference.Rows.Add(rowNew)
        Next

    End Function
    Public Function ExecuteSqlString(ByVal strSql As String) As Boolean
        'Description:   Executes the supplied sql script

        Dim datalibrary As New DataHandler(mbAccessDatabase, mstrConn)

        ExecuteSqlString = datalibrary.ExecuteSqlScript(strSql)

    End Function
    Public Function GetDataSet(ByRef objDS As DataSet, Optional ByVal strSQL As String = "", Optional ByVal SelectType As SelectionType = SelectionType.None) As Boolean
        'Description:   Fills a data set from the supplied sql or the standard selection

        On Error GoTo ErrorHandler

        Dim datalibrary As New DataHandler(mbAccessDatabase, mstrConn)

        If strSQL = "" Then
            Select Case SelectType
                Case SelectionType.Programme
                    strSQL = "SELECT * FROM prgProgramme ORDER BY prgProgrammeName"
                Case SelectionType.Project
                    strSQL = "SELECT * FROM prjProject ORDER BY prjProjectName"
                Case SelectionType.Organisation
                    strSQL = "SELECT * FROM orgOrganisation ORDER BY orgOrganisationName"
            End Select
        End If
        If strSQL = "" Then Exit Function

        If objDS Is Nothing Then objDS = New DataSet
        GetDataSet = datalibrary.GetDataSet(objDS, strSQL)

        ' Tidy up
        datalibrary = Nothing

        Exit Function

ErrorHandler:
        GetDataSet = False
        ExceptionHandler()
    End Function
    Public Function GetDataTableGeneral(ByRef objDT As DataTable, ByVal strSQL As String) As Boolean
        'Description:   Fills a data table from the supplied sql

        On Error GoTo ErrorHandler

        Dim datalibrary As New DataHandler(mbAccessDatabase, mstrConn)

        If strSQL = "" Then Exit Function

        If objDT Is Nothing Then objDT = New DataTable
        GetDataTableGeneral = datalibrary.GetDataTableGeneral(objDT, strSQL)

        ' Tidy up
        datalibrary = Nothing

        Exit Function

ErrorHandler:
        GetDataTableGeneral = False
        ExceptionHandler()
    End Function
    Public Function GetDatabaseField(ByVal strTableName As String, ByVal strFieldName As String, ByVal strPrimaryKey As String) As String
        'Description:   Returns a field value for a given primary key

        On Error GoTo ErrorHandler

        Dim datalibrary As New DataHandler(mbAccessDatabase, mstrConn)

        ' Return value
        GetDatabaseField = datalibrary.GetDatabaseField(strTableName, strFieldName, strPrimaryKey)

        ' Tidy up
        datalibrary = Nothing

        Exit Function

ErrorHandler:
        GetDatabaseField = ""
        ExceptionHandler()
    End Function
    Public Function OrganisationDelete(ByVal intOrgId As Integer) As Boolean
        'Description:   Deletes the given organisation

        Dim objOrganisation As New Organisation(mbAccessDatabase, mstrConn)

        ' Remove is a Sub that throws when the delete fails.
        Try
            objOrganisation.Remove(intOrgId, CInt(Val(VelvidexUser.UserID)))
            OrganisationDelete = True
        Catch
        End Try

    End Function
    Public Function RetrieveUserAccessLevels() As Boolean
        'Description:   Initialise the required global variables with appropriate user access strings
        'Parameters:    none
        'Returns:       success indicator
        'Date:          24/04/08
        'Modified:      05/08/09 - update incase productivity levels are disabled.
        '               04/09/09 - update for revised Access Level data format 

        On Error GoTo ErrorHandler

        Dim dsAccessData As New DataSet
        Dim rowAccess As DataRow
        Dim strType As String
        Dim strItem As String
        Dim strLevel As String
        Dim strTable As String
        Dim strSql As String

        Dim strOrgString As String = ""
        Dim strPrgString As String = ""
        Dim strPrjString As String = ""

        'Return if no levels are to be applied and exit
        If Not mbLevelRestrictions Then Return True

        'Get the user access details from mntUserAccess
        strSql = "SELECT * FROM mntUserAccess WHERE mntUserID = " & CStr(Val(VelvidexUser.UserID)) & " ORDER BY mntUserAccessType, mntUserAccessItemId"

        'Launch function
        dsAccessData = Nothing
        dsAccessData = New DataSet
        If Not GetDataSet(dsAccessData, strSql) Then
            MsgBox("Could not retrieve user access details.", MsgBoxStyle.Critical, "WelleRio")
            Return False
        End If

        With dsAccessData

            'Add relevant rows of data to form the controlling variables.
            If .Tables.Count > 0 Then
                If .Tables(0).Rows.Count > 0 Then
                    For Each rowAccess In .Tables(0).Rows
                        strType = rowAccess("mntUserAccessType").ToString
                        strItem = rowAccess("mntUserAccessItemId").ToString
                        strLevel = rowAccess("mntUserAccessLevel").ToString
                        strTable = rowAccess("mntUserAccessItemTable").ToString
                        Select Case strType
                            Case "ORG"
                                strOrgString &= strItem & "~" & strTable & "~" & strLevel & "*"
                            Case "PRG"
                                strPrgString &= strItem & "~" & strTable & "~" & strLevel & "*"
                            Case "PRJ", "INI"
                                strPrjString &= strItem & "~" & strTable & "~" & strLevel & "*"
                        End Select
                    Next
                End If
            End If

        End With
        VelvidexUser.UserOrganisations = strOrgString
        VelvidexUser.UserProgrammes = strPrgString
        VelvidexUser.UserProjects = strPrjString

        mbLevelRestrictions = True

        'Tidy up
        RetrieveUserAccessLevels = True
        dsAccessData.Dispose()
        dsAccessData = Nothing

        Exit Function

ErrorHandler:
        RetrieveUserAccessLevels = False
        MsgBox("Could not retrieve user access details.", MsgBoxStyle.Critical, "WelleRio")
        ExceptionHandler()
        Exit Function
    End Function
    Public Function CreateOutlookTask(ByVal strMailTo As String, ByVal strSubject As String, ByVal strBody As String) As Boolean
        'Description:   sends a default outlook task.
        'Returns:       success indicator
        'Date:          21/10/02  
        'Modified:      

        On Error GoTo ErrorHandler

        Dim oApp As Outlook.Application
        Dim oNS As Outlook.NameSpace
        Dim oTask As Outlook.TaskItem
        Dim oTasks As Outlook.Items
        Dim olFolder As Outlook.MAPIFolder

        'Create a reference to Outlook.
        oApp = New Outlook.Application

        'Create a reference to MAPI.
        oNS = oApp.GetNamespace("MAPI")

        'Grab reference to default task folder.
        olFolder = oNS.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks)

        'Create a reference to all items in collection.
        oTasks = olFolder.Items

        'Create task.
        oTask = oApp.CreateItem(Outlook.OlItemType.olTaskItem)
        oTask.Body = strBody
        oTask.Subject = strSubject
        oTask.DueDate = Date.Today
        oTask.StartDate = Nothing
        oTask.Owner = "Jane Doe"

        oTask.Assign()
        oTask.Save()
        CreateOutlookTask = True

        'Tidy up
        oApp = Nothing
        oNS = Nothing
        oTasks = Nothing
        oTask = Nothing

        Exit Function

ErrorHandler:
        CreateOutlookTask = False
        MsgBox("An error has occurred creating the Outlook Task.", MsgBoxStyle.Critical, "WelleRio")
        Exit Function

    End Function
    Public Function SendEmail(ByVal strMailTo As String, ByVal strSubject As String, ByVal strBody As String) As Boolean
        'Description:   creates an email and displays it.
        'Returns:       success indicator
        'Date:          21/10/02  
        'Modified:      

        On Error GoTo ErrorHandler

        Dim oOut As Outlook.Application
        Dim oMsg As Outlook.MailItem
        Dim oNS As Outlook.NameSpace
        Dim strEmail As String

        'Create a reference to Outlook.
        oOut = New Outlook.Application

        'Create a reference to MAPI.
        oNS = oOut.GetNamespace("MAPI")

        'Get the person's email address
        strEmail = GetEmailAddress(strMailTo)
        If strEmail = "" Then
            MsgBox("Email address not defined for selected person - email message cannot be generated.", MsgBoxStyle.Exclamation, "WelleRio")
            Return False
        End If

        'Create new email, set proprties and display it.
        oMsg = oOut.CreateItem(Outlook.OlItemType.olMailItem)
        oMsg.Subject = strSubject
        oMsg.To = strEmail
        oMsg.Body = strBody
        oMsg.Display()
        SendEmail = True

        'Tidy up
        oOut = Nothing
        oNS = Nothing

        Exit Function

ErrorHandler:
        SendEmail = False
        MsgBox("An error has occurred emailing the details of the assigned task.", MsgBoxStyle.Critical, "WelleRio")
        Exit Function

    End Function
    Public Function GetProjectName(ByVal strProjectId As String) As String
        'Description:   Returns the name of a given Project ID
        'Parameters:    'strProjectId: project id
        'Returns:       Project name
        'Date:          19/11/02  
        'Modified:      

        On Error GoTo ErrorHandler

        Dim datalibrary As DataHandler

        ' Initialise
        datalibrary = New DataHandler(mbAccessDatabase, mstrConn)

        ' Return value
        GetProjectName = datalibrary.GetDatabaseField("prjProject", "prjProjectName", strProjectId)

        ' Tidy up
        datalibrary = Nothing

        Exit Function

ErrorHandler:
        GetProjectName = ""
        ExceptionHandler()
        Exit Function

    End Function
    Public Function GetProgrammeName(ByVal strProgId As String) As String
        'Description:   Returns the name of a given Programme ID
        'Parameters:    'strProjectId: project id
        'Returns:       Project name
        'Date:          19/11/02  
        'Modified:      

        On Error GoTo ErrorHandler

        Dim datalibrary As DataHandler

        ' Initialise
        datalibrary = New DataHandler(mbAccessDatabase, mstrConn)

        ' Return value
        GetProgrammeName = datalibrary.GetDatabaseField("prgProgramme", "prgProgrammeName", strProgId)

        ' Tidy up
        datalibrary = Nothing

        Exit Function

ErrorHandler:
        GetProgrammeName = False
        ExceptionHandler()
        Exit Function

    End Function
    Public Function GetProgrammeCode(ByVal strProgId As String) As String
        'Description:   Returns the code of a given Programme ID
        'Parameters:    'strProjectId: project id
        'Returns:       Programme code
        'Date:          13/12/02  
        'Modified:      

        On Error GoTo ErrorHandler

        Dim datalibrary As DataHandler

        ' Initialise
        datalibrary = New DataHandler(mbAccessDatabase, mstrConn)

        ' Return value
        GetProgrammeCode = datalibrary.GetDatabaseField("prgProgramme", "prgProgrammeCode", strProgId)

        ' Tidy up
        datalibrary = Nothing

        Exit Function

ErrorHandler:
        GetProgrammeCode = False
        ExceptionHandler()
        Exit Function

    End Function
    Public Function GetProjectCode(ByVal strProjectId As String) As String
        'Description:   Returns the code of a given Project ID
        'Parameters:    'strProjectId: project id
        'Returns:       Project name
        'Date:          13/12/02  
        'Modified:      

        On Error GoTo ErrorHandler

        Dim datalibrary As DataHandler

        ' Initialise
        datalibrary = New DataHandler(mbAccessDatabase, mstrConn)

        ' Return value
        GetProjectCode = datalibrary.GetDatabaseField("prjProject", "prjProjectCode", strProjectId)

        ' Tidy up
        datalibrary = Nothing

        Exit Function

ErrorHandler:
        GetProjectCode = False
        ExceptionHandler()
        Exit Function

    End Function
    Public Function GetOrganisationCode(ByVal strProjectId As String) As String
        'Description:   Returns the code of a given Project ID
        'Parameters:    'strProjectId: project id
        'Returns:       Project name
        'Date:          29/08/06
        'Modified:      

        On Error GoTo ErrorHandler

        Dim datalibrary As DataHandler

        ' Initialise
        datalibrary = New DataHandler(mbAccessDatabase, mstrConn)

        ' Return value
        GetOrganisationCode = datalibrary.GetDatabaseField("orgOrganisation", "orgOrganisationCode", strProjectId)

        ' Tidy up
        datalibrary = Nothing

        Exit Function

ErrorHandler:
        GetOrganisationCode = False
        ExceptionHandler()
        Exit Function

    End Function
    Public Function GetEmailAddress(ByVal strItem As String) As String
        'Description:   Retrieves the email address for a person or returns the person ID
        'Parameters:    strItem: code
        'Date:          22/10/02
        'Amended:       

        On Error GoTo ErrorHandler

        Dim strResult As String = ""
        Dim dsReferenceData As DataSet
        Dim dtaReferenceData As DataTable
        Dim rowSelected As DataRow

        'Get a copy of the reference data
        dsReferenceData = New DataSet
        dsReferenceData = modWelleRioXMLGeneral.dsReference.Copy()

        'Select the required table
        dtaReferenceData = dsReferenceData.Tables(0)

        'Get the data item
        For Each rowSelected In dtaReferenceData.Rows
            If rowSelected.Item(0).ToString = strItem Then
                strResult = rowSelected.Item(4).ToString
                Exit For
            End If
        Next

        'Tidy up
        dsReferenceData = Nothing

        Return strResult

ErrorHandler:

        Return strItem
    End Function
    Public Function ClearCurrentParentTree() As Boolean
        'Description:   Clear the current tree in order to: 
        '                   1. seach a new parent tree
        '                   2. replace the existing parent tree at the start of a new addition
        '               A separate routine (yet to be developed) will be used for location of tree items.
        'Modifies      mstrCurrentParentSelection
        'Returns:      event handled
        'Date:         16/09/02  
        'Amendment:    10/02/06 - Clear 12 items now to stop errors.
        '              14/05/09 - changed to clear first five levels only.

        Dim count As Integer

        For count = 0 To 5
            mstrCurrentParentSelection(count) = ""
        Next count

    End Function
    Public Function AddToCurrentParentTree(ByVal strNewParentTag As String) As Boolean
        'Description:   Add the following new parent to the rolling tree (actually does what can better be defined as
        '               pushing a value onto a stack).
        'Amends         mstrCurrentParentSelection
        'Returns:       event handled
        'Date:          16/09/02  
        'Amendment:     20/02/06 - increase parent stack to 11, remembered when selecting nodes, tree changes.
        '               14/05/09 - change to limit parent stack to 5, as upper levels are not required.

        'NOTE!!!!       THIS CODE wii only work if called for initialisation data when the parent stack is empty.
        '               (so will be all blanks at the time of the call).

        Dim count As Integer

        For count = 4 To 0 Step -1
            mstrCurrentParentSelection(count + 1) = mstrCurrentParentSelection(count)
        Next count
        mstrCurrentParentSelection(0) = strNewParentTag

    End Function
    Public Function RemoveFromCurrentParentTree() As Boolean
        'Description:   Removes the latest parent item from the parent tree (actually does what can better be defined as
        '               popping a value from the stack).
        'Amends         mstrCurrentParentSelection
        'Returns:        event handled
        'Date:          16/09/02 
        'Amendment:     20/02/06 - rewrite for new format and clear last level

        Dim intCount As Integer

        For intCount = 1 To 5
            mstrCurrentParentSelection(intCount - 1) = mstrCurrentParentSelection(intCount)
        Next intCount
        mstrCurrentParentSelection(5) = ""


    End Function
    Public Function ConvertTextToDecimal(ByVal strInput As String, Optional ByVal intDPs As Integer = 0) As Decimal
        'Description:   Given a string input, convert it to a decimal value.
        'Parameters:    strInput: string format value
        '               intDPs: integer - no of DPs expected in response
        'Returns:       value in right format
        'Date:          12/02/02
        'Modified:      03/06/02 - Complete re-write to handle Northern Irish format (.,) rather than (,.)
        '               20/07/04 - Added checking for valid value
        '               12/09/06 - Added rounding of cents portion
        '               28/04/10 - delete rounding down to two decimal places (limit had effectively been set to 99,999.99)

        Dim lngCount As Integer
        Dim strChar As String
        Dim lngAsc As Integer
        Dim strResult As String = ""

        'Parse money figure extracting any extraeneous characters then work back from there
        If strInput = "" Then
            Return 0
        End If
        
        'Allow for null thousand separators first
        If mstrThousandSeparator = "," Then
            strInput = Replace(strInput, ",", "")
        End If
        If mstrThousandSeparator = "." And mstrDecimalSeparator <> "." Then
            strInput = Replace(strInput, ".", "")
            strInput = Replace(strInput, mstrDecimalSeparator, ".")
        End If

        For lngCount = 1 To Len(strInput)
            strChar = Mid(strInput, lngCount, 1)
            lngAsc = Asc(strChar)
            Select Case lngAsc
                Case 48 To 57           'valid number
                    strResult = strResult & strChar
                Case 46             'valid decimal sign, a second one is ignored
                    If InStr(strResult, ".") = 0 Then strResult = strResult & strChar
                Case 45             'negative value
                    If Len(strResult) = 0 Then strResult = strResult & strChar

            End Select
        Next lngCount

        If strResult = "" Then
            ConvertTextToDecimal = 0
        Else
            ConvertTextToDecimal = Decimal.Parse(strResult, Globalization.CultureInfo.InvariantCulture)
        End If

    End Function

End Module
