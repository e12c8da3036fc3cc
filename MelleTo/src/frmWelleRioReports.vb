' Builds one of four meeting reports from the database and writes it into a new Word document
' through Word interop. The OK button checks the date pickers and calls DisplayReport.
' DisplayReport first loads a flattened organisation, programme and project table into
' dsTreeviewData. It then fills an in-memory DataTable whose string columns each report reuses
' with its own meaning, and finally drives Word's Selection to type a heading and a bordered table
' row by row. The lookup helpers at the end read only dsTreeviewData, so they work only after
' RetrieveTreeviewStructure has succeeded in the same run. CurrentReport must be set before OK is
' clicked, because both Select Case blocks in DisplayReport branch on it.
Option Explicit On 

Imports Word = Microsoft.Office.Interop.Word


''' <summary>
''' Holds one report choice (CurrentReport) and a date range taken from two pickers. Each report run
''' reloads the organisation lookup into dsTreeviewData before any level name is resolved.
''' </summary>
Public Class frmWelleRioReports

#Region " Module level constants, variables and properties "

    Private mintProjectId As Integer = 0
    Private mintProgrammeId As Integer = 0
    ''' <summary>
    ''' Selects which report DisplayReport builds and formats. A value outside 0 to 3 matches
    ''' neither Select Case, so no rows are built, no table is typed, and Word opens with an empty
    ''' landscape page.
    ''' </summary>
    Private mintCurrentReport As Integer
    ' 0 = Overdue tasks (sequence detail report)
    ' 1 = Programmes / Projects list
    ' 2 = Org Level, List
    ' 3 = Programme/Project, user tasks
    Private mintReportId As Integer = 0
    ''' <summary>
    ''' A flattened list of ORG, PRG and PRJ rows with the columns aType, aID, aName, aParentOrg,
    ''' aParentProg, aParentProject, aSub and aInit. RetrieveTreeviewStructure fills it and the
    ''' three lookup helpers read it. They index Tables(0), which does not exist in this new empty
    ''' DataSet until that load has run.
    ''' </summary>
    Private dsTreeviewData As New DataSet

    ''' <summary>
    ''' Plain pass-through to mintCurrentReport with no range check. It has to be set before OK is
    ''' clicked, since DisplayReport reads the field directly.
    ''' </summary>
    Property CurrentReport() As Integer
        Get
            Return mintCurrentReport
        End Get
        Set(ByVal Value As Integer)
            mintCurrentReport = Value
        End Set
    End Property
#End Region

#Region " Windows form handling and structural code. "

    ''' <summary>
    ''' Both pickers start at the current moment, so the default range covers just today for the
    ''' reports that filter on meeting date.
    ''' </summary>
    Sub New()
        MyBase.New()

        InitializeComponent()
        '   Set today's date for start and end dates
        dtpEndDate.Value = Now
        dtpStartDate.Value = Now

    End Sub
#End Region

#Region " Events in form "

    ''' <summary>
    ''' Validates the date range from the picker text, then runs DisplayReport with the OK button
    ''' disabled.
    ''' </summary>
    Private Sub btnOKClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim datStartDate As Date
        Dim datEndDate As Date

        '   Check start date is before end date
        datStartDate = CDate(dtpStartDate.Text)
        datEndDate = CDate(dtpEndDate.Text)
        ' DateDiff counts calendar days from end to start, so a start two days after the end gives
        ' 2 and is rejected. The same day gives 0 and is accepted, as is any start before the end,
        ' which gives a negative count.
        If DateDiff(DateInterval.Day, datEndDate, datStartDate) > 0 Then
            MsgBox("Start date must be before selected end date for date range.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "WelleRio")
            dtpStartDate.Focus()
            Exit Sub
        End If
        ' OK stays disabled while the report is built, so a second click cannot start another run.
        ' DisplayReport traps its own errors and returns normally, so control comes back here and
        ' the button is enabled again.
        btnOK.Enabled = False
        DisplayReport()
        btnOK.Enabled = True
    End Sub

    ''' <summary>
    ''' Closes the form without producing a report.
    ''' </summary>
    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
#End Region

#Region " Reports Generation area "

    ''' <summary>
    ''' Runs in two phases: a Select Case on mintCurrentReport fills dtpReportData, then a second
    ''' Select Case on the same value types that data into Word. Each rep* column has a fixed
    ''' meaning only within one report, so the two Case blocks for a report must be changed
    ''' together. Reports 1 and 2 filter on the picker range; reports 0 and 3 ignore it.
    ''' </summary>
    Public Sub DisplayReport()
        ' Error trapping covers the whole method, including the Word automation, and sends any
        ' runtime error to the handler at the end.
        On Error GoTo ErrorHandler

        '   This routine will create the required report and pass it to the user via
        '   a Word document. 

        Dim intMeetingId As Integer                     '   Temporary variable - contains the meeting ID. 
        Dim datDateValue As Date                        '   Temporary variable - contains a date. 
        Dim datStart As Date                            '   Temporary variable - contains the start date/time of a meeting. 
        Dim datEnd As Date                              '   Temporary variable - contains the end date/time of a meeting. 
        Dim decTotalCost As Decimal                     '   Used to accumulate the cost of attendance at a single meeting. 
        Dim decPersonnelCost As Decimal                 '   Used to hold cost of meeting for each user. 
        Dim decMeetingCost As Decimal                   '   Used to hold cost of meeting for each user. 
        Dim decMinutes As Decimal                       '   Length of meeting in minutes. 
        Dim decTotalMeetingCost As Decimal              '   Accumulation of meeting costs. 
        Dim dsReportData As New DataSet                 '   Holds the data displayed in the report. 
        Dim dtpReportData As New DataTable("Data")      '   Holds the data displayed in the report.
        Dim dsReportSource As New DataSet               '   Holds the raw report data being formatted
        Dim drReportData As DataRow                     '   Row in the report source. 
        Dim drReportItem As DataRow                     '   Corresponding item in the report data. 
        '   Temporary variables for holding read values without having to re-read fields. 
        Dim strReportName As String
        Dim strMeetingID As String
        Dim strAttendeeID As String
        Dim strAttended As String
        Dim strLevel As String
        Dim strLevelID As String
        Dim strAction As String
        Dim strInitials As String
        Dim strPriority As String
        Dim strType As String
        Dim strMeetingTitle As String
        Dim strFrequency As String
        Dim strLength As String
        Dim strCostAttendees As String
        Dim strMeetingPurpose As String
        Dim strSQL As String

        decTotalCost = 0

        ' The wait cursor stays on while the queries run and Word is driven. It is set back to the
        ' default just before the report is handed over.
        Cursor.Current = Cursors.WaitCursor
        '   Load the organisation structure used to name the levels in the reports.
        If Not RetrieveTreeviewStructure(dsTreeviewData) Then
            MsgBox("An error has occurred retrieving organisation level structure required in the reports.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "WelleRio")
            Exit Sub
        End If
        ' dsReportData only serves as the owner of dtpReportData; rows are read back from
        ' dtpReportData directly.
        dsReportData.Tables.Add(dtpReportData)

        '   Create the columns which will be present in the report
        With dtpReportData
            ' Every column is a string, including the cost and minute columns, so numbers are
            ' stored as text and read back with Val. The same sixteen columns serve all four
            ' reports, and each report gives them its own meaning.
            .Columns.Add("repMeetingId", Type.GetType("System.String"))
            .Columns.Add("repOrgLevel", Type.GetType("System.String"))
            .Columns.Add("repType", Type.GetType("System.String"))
            .Columns.Add("repProgName", Type.GetType("System.String"))
            .Columns.Add("repMeetingTitle", Type.GetType("System.String"))
            .Columns.Add("repFrequency", Type.GetType("System.String"))
            .Columns.Add("repLength", Type.GetType("System.String"))
            .Columns.Add("repOwner", Type.GetType("System.String"))
            .Columns.Add("repPurpose", Type.GetType("System.String"))
            .Columns.Add("repAttendees", Type.GetType("System.String"))
            .Columns.Add("repActions", Type.GetType("System.String"))
            .Columns.Add("repCostColumn1", Type.GetType("System.String"))
            .Columns.Add("repCostColumn2", Type.GetType("System.String"))
            .Columns.Add("repCostColumn3", Type.GetType("System.String"))
            .Columns.Add("repDateColumn1", Type.GetType("System.String"))
            .Columns.Add("repDateColumn2", Type.GetType("System.String"))
        End With
        ' 0 = Overdue tasks

        ' 1 = Programmes / Projects list
        ' 2 = Org Level, List
        ' 3 = Programme/Project, user tasks

        Select Case mintCurrentReport

            ' Each row is an unfinished meeting task whose action target date is before today.
            ' repCostColumn1 holds the action code, repPurpose the priority text, repDateColumn1
            ' the target date, repDateColumn2 the task's assigned date and repOwner the owner's
            ' initials. repProgName holds the level name plus a second "Meeting Title:" line.
            Case 0      '   Overdue meeting action points (for the current user only). 
                strReportName = "rptMeetingsOverdueTasks"
                '   Note the use of the OLE notation for the actionee 
                strSQL = "SELECT t.tskAssignedDate, ms.mtgMeetingTitle, ms.mtgMeetingLevel, ms.mtgMeetingLevelId, " _
                     & "ma.mtgActionPriority, ma.mtgActionTargetDate, ma.mtgActionDetails, ma.mtgActionCode," _
                     & "ma.mtgActionOwner  " _
                     & "FROM (tskTaskList t LEFT JOIN mtgMeetingSequence ms ON t.tskAssociatedId = ms.mtgMeetingSequenceId)  " _
                     & "LEFT JOIN mtgMeetingAction ma ON t.tskChildTableItemId = ma.mtgActionId  " _
                     & "WHERE tskAssociatedType = 'MTG' AND tskTaskCompleted = 0 "
                ' Access evaluates Date() itself, while other databases get today's date as a
                ' quoted string from FormatDate. In both forms the test is strictly greater, so an
                ' action due today does not yet count as overdue.
                If mbAccessDatabase Then
                    strSQL &= " AND Date() > mtgActionTargetDate "
                Else
                    strSQL &= " AND '" & FormatDate(Date.Today, FormatDateType.DatabaseDate) & "' > mtgActionTargetDate "
                End If
                strSQL &= " ORDER BY tskAssociatedId"
                ' The result of GetDataSet, which RetrieveTreeviewStructure tests as a condition,
                ' is ignored here. The Nothing and table-count checks below decide whether any
                ' rows are built, so when no table comes back the report keeps only its heading
                ' row.
                GetDataSet(dsReportSource, strSQL, SelectionType.None)
                If Not dsReportSource Is Nothing Then
                    If dsReportSource.Tables.Count > 0 Then
                        For Each drReportData In dsReportSource.Tables(0).Rows

                            '   Retrieve the meeting title. 
                            strMeetingTitle = drReportData.Item("mtgMeetingTitle").ToString

                            '   Retrieve the action ref.
                            strAction = drReportData.Item("mtgActionCode").ToString

                            '   Retrieve the level at which meeting is held.
                            strLevel = drReportData.Item("mtgMeetingLevel").ToString
                            ' The column name differs in case from mtgMeetingLevelId in the SELECT
                            ' list, and DataRow lookup by name falls back to a case-insensitive
                            ' match. strLevelId is the same variable as the declared strLevelID,
                            ' since Visual Basic names ignore case.
                            strLevelId = drReportData.Item("mtgMeetingLevelID").ToString

                            '   Get the priority. This will need to be done via a lookup on the 
                            '   priority field in the mntPriority table. 
                            strPriority = drReportData.Item("mtgActionPriority").ToString
                            ' GetReferenceText turns the stored priority code into its text from
                            ' mntPriorityStatus. A result of "0" is treated as no priority and
                            ' shown blank.
                            strPriority = CType(GetReferenceText(strPriority, "mntPriorityStatus", False, 0), String)
                            '   Manage the {None} option.
                            If strPriority = "0" Then strPriority = ""

                            '   Get the owner of the action. 
                            strReportName = drReportData.Item("mtgActionOwner").ToString
                            strInitials = GetPersonReportInitials(strReportName, False)

                            ' IIf evaluates both branches, so the ToString calls run in every case
                            ' and IsDate only decides which value is kept. A value that is not a
                            ' date, including DBNull whose ToString is empty, becomes
                            ' Date.MinValue, which marks a blank date cell. strAttendeeId is
                            ' reused to carry the formatted target date.
                            datStart = CType(IIf(IsDate(drReportData.Item("mtgActionTargetDate").ToString), drReportData.Item("mtgActionTargetDate").ToString, Date.MinValue), Date)
                            strAttendeeId = ""
                            If datStart <> Date.MinValue Then
                                strAttendeeId = FormatDate(datStart, FormatDateType.DisplayDate)
                            End If

                            ' The same pattern for the task's assigned date, with strAttended
                            ' reused to carry its display text. The target date in datStart has
                            ' already been formatted, so overwriting it here is harmless.
                            datStart = CType(IIf(IsDate(drReportData.Item("tskAssignedDate").ToString), drReportData.Item("tskAssignedDate").ToString, Date.MinValue), Date)
                            strAttended = ""
                            If datStart <> Date.MinValue Then
                                strAttended = FormatDate(datStart, FormatDateType.DisplayDate)
                            End If

                            '   Get Programme / project level name if required.
                            strReportName = ""
                            ' PRG and SPG use programme names, PRJ and SPJ use project names, INI
                            ' is looked up among PRJ rows but labelled Initiative, and ORG uses
                            ' organisation names. Any other code leaves the name empty, so the
                            ' cell starts with a blank line before the meeting title. An ID with
                            ' no lookup row gives a label with nothing after it, such as "Project:
                            ' ".
                            If strLevel = "PRG" Or strLevel = "SPG" Then
                                '   Programme
                                strReportName = "Programme: " & ReportsRetrieveName("PRG", strLevelId)
                            ElseIf strLevel = "PRJ" Or strLevel = "SPJ" Then
                                '   Project
                                strReportName = "Project: " & ReportsRetrieveName("PRJ", strLevelId)
                            ElseIf strLevel = "INI" Then
                                '   Initiative
                                strReportName = "Initiative: " & ReportsRetrieveName("PRJ", strLevelId)
                            ElseIf strLevel = "ORG" Then
                                '   Organisation level.
                                strReportName = "Organisation: " & ReportsRetrieveName("ORG", strLevelId)
                            End If
                            '   Add in the call.
                            strReportName &= vbCrLf & "Meeting Title: " & drReportData.Item("mtgMeetingTitle").ToString

                            '   Create a new row.
                            drReportItem = dtpReportData.NewRow()
                            '   Add in details. 
                            drReportItem.Item("repProgName") = strReportName
                            '   Populate with the dates
                            drReportItem.Item("repDateColumn1") = strAttendeeId
                            drReportItem.Item("repDateColumn2") = strAttended
                            '   Add the priority
                            drReportItem.Item("repPurpose") = strPriority
                            '   Add in details. 
                            drReportItem.Item("repActions") = drReportData.Item("mtgActionDetails").ToString
                            '   Add the owner
                            drReportItem.Item("repOwner") = strInitials
                            '   Add the meeting title to the report
                            drReportItem.Item("repMeetingTitle") = strMeetingTitle
                            '   Add the action ref to the report
                            drReportItem.Item("repCostColumn1") = strAction
                            '   Add the row into the dataset
                            dtpReportData.Rows.Add(drReportItem)

                        Next
                    End If
                End If

            ' Works in two passes. The first adds one row per set of minutes whose mtgMeetingDate
            ' falls in the picker range and stores the meeting length in minutes. The second reads
            ' attendance records for the same range and folds attendee initials and cost into
            ' those rows by matching repMeetingId.
            Case 1      '   Programmes/Projects list
                strReportName = "rptMeetingsProgProjects"

                strSQL = "SELECT ms.mtgMeetingTitle, ms.mtgMeetingLevel, ms.mtgMeetingLevelId, " _
                & "ms.mtgMeetingPurpose, ms.mtgMeetingFrequency, mm.mtgMeetingActualStart, " _
                & "mm.mtgMeetingActualEnd, mm.mtgMeetingId  " _
                & "FROM mtgMeetingMinutes mm  " _
                & "LEFT JOIN mtgMeetingSequence ms ON mm.mtgMeetingSequenceId = ms.mtgMeetingSequenceId "
                ' Access needs #...# date literals while other databases take quoted strings, both
                ' produced by FormatDate with DatabaseDate. Both bounds use >= and <=, so the two
                ' picked days themselves are included when mtgMeetingDate holds plain dates.
                If mbAccessDatabase Then
                    strSQL &= " WHERE mtgMeetingDate >= #" & FormatDate(dtpStartDate.Value, FormatDateType.DatabaseDate) _
                         & "# AND mtgMeetingDate <= #" & FormatDate(dtpEndDate.Value, FormatDateType.DatabaseDate) & "#"
                Else
                    strSQL &= " WHERE mtgMeetingDate >= '" & FormatDate(dtpStartDate.Value, FormatDateType.DatabaseDate) _
                         & "' AND mtgMeetingDate <= '" & FormatDate(dtpEndDate.Value, FormatDateType.DatabaseDate) & "'"
                End If
                ' Sorting by level code then level ID keeps the meetings of one programme, project
                ' or organisation together, and this order carries straight into the Word table.
                strSQL &= " ORDER BY ms.mtgMeetingLevel, ms.mtgMeetingLevelId"
                GetDataSet(dsReportSource, strSQL, SelectionType.None)
                If Not dsReportSource Is Nothing Then
                    If dsReportSource.Tables.Count > 0 Then
                        For Each drReportData In dsReportSource.Tables(0).Rows
                            strMeetingID = drReportData.Item("mtgMeetingId").ToString
                            strLevel = drReportData.Item("mtgMeetingLevel").ToString
                            strLevelID = drReportData.Item("mtgMeetingLevelId").ToString
                            strMeetingTitle = drReportData.Item("mtgMeetingTitle").ToString
                            strMeetingPurpose = drReportData.Item("mtgMeetingPurpose").ToString

                            strReportName = ""
                            If strLevel = "PRG" Or strLevel = "SPG" Then
                                strReportName = "Programme: " & ReportsRetrieveName("PRG", strLevelID)
                            ElseIf strLevel = "PRJ" Or strLevel = "SPJ" Then
                                strReportName = "Project: " & ReportsRetrieveName("PRJ", strLevelID)
                            ElseIf strLevel = "INI" Then
                                strReportName = "Initiative: " & ReportsRetrieveName("PRJ", strLevelID)
                            ElseIf strLevel = "ORG" Then
                                strReportName = "Organisation Level: " & ReportsRetrieveName("ORG", strLevelID)
                            End If

                            strFrequency = drReportData.Item("mtgMeetingFrequency").ToString
                            ' The frequency code becomes its text from mntFrequency; a "0" result
                            ' means no frequency and is shown blank.
                            strFrequency = CType(GetReferenceText(strFrequency, "mntFrequency", False, 0), String)
                            If strFrequency = "0" Then strFrequency = ""

                            ' Actual start and end come from the minutes; either one missing or
                            ' unparseable becomes Date.MinValue.
                            datStart = CType(IIf(IsDate(drReportData.Item("mtgMeetingActualStart").ToString), drReportData.Item("mtgMeetingActualStart").ToString, Date.MinValue), Date)
                            datEnd = CType(IIf(IsDate(drReportData.Item("mtgMeetingActualEnd").ToString), drReportData.Item("mtgMeetingActualEnd").ToString, Date.MinValue), Date)
                            strLength = ""
                            decMinutes = 0
                            ' Comparing a Date with Nothing compares it with Date.MinValue, so
                            ' this test means both times were present. Otherwise decMinutes stays
                            ' 0, and that later stops any attendee of this meeting from adding
                            ' cost.
                            If datStart <> Nothing And datEnd <> Nothing Then
                                ' Whole minutes from start to end; an end earlier than the start
                                ' gives a negative count.
                                decMinutes = CDec(DateDiff(DateInterval.Minute, datStart, datEnd))
                                ' The "#.##" format drops trailing zeros and the leading zero. For
                                ' example, 90 minutes gives "1.5" then "1.5 hours", 60 minutes
                                ' gives "1" then "1 hour", and 45 minutes gives ".75 hours".
                                strLength = Format(decMinutes / 60, "#.##")
                                strLength = CType(IIf(strLength = "1", strLength & " hour", strLength & " hours"), String)
                            End If
                            ' A length left empty because the times were missing is shown as n/a.
                            If strLength = "" Then strLength = "n/a"

                            '   Create a new row.
                            drReportItem = dtpReportData.NewRow()
                            '   Add in details. 
                            drReportItem.Item("repMeetingId") = strMeetingID
                            drReportItem.Item("repProgName") = strReportName
                            drReportItem.Item("repMeetingTitle") = strMeetingTitle
                            drReportItem.Item("repFrequency") = strFrequency
                            drReportItem.Item("repLength") = strLength
                            drReportItem.Item("repPurpose") = strMeetingPurpose
                            drReportItem.Item("repAttendees") = ""
                            drReportItem.Item("repCostColumn1") = ""
                            ' repCostColumn2 keeps the minutes as text in the string column (90
                            ' becomes "90") for the cost pass to read back with Val.
                            ' repCostColumn3 starts empty, so the running total reads as 0 for the
                            ' first attendee. repCostColumn1 stays empty for a meeting that no
                            ' attendance row reaches.
                            drReportItem.Item("repCostColumn2") = decMinutes
                            drReportItem.Item("repCostColumn3") = ""
                            dtpReportData.Rows.Add(drReportItem)

                            '   Later... obtaining the attendees and cost of meeting.
                        Next
                    End If
                End If

                '   set up the list of meetings. 
                '   now run through each of the meetings, pulling out the cost information for the 
                '   meeting. 
                strSQL = "SELECT ma.mtgMeetingId, ma.mtgAttendeeId, ma.mtgAttendeeAttended " _
                     & " FROM mtgMeetingAttendee ma LEFT JOIN mtgMeetingMinutes mm ON ma.mtgMeetingId = mm.mtgMeetingId "
                ' Attendance rows for minutes in the same date range. Because the WHERE clause
                ' tests mm columns, only attendees whose meeting matched a minutes record in range
                ' come back, which mirrors the rows built above. Ordering by meeting ID keeps one
                ' meeting's attendees together, but the matching below does not rely on that
                ' order.
                If mbAccessDatabase Then
                    strSQL &= " WHERE mm.mtgMeetingDate >= #" & FormatDate(dtpStartDate.Value, FormatDateType.DatabaseDate) _
                         & "# AND mm.mtgMeetingDate <= #" & FormatDate(dtpEndDate.Value, FormatDateType.DatabaseDate) & "#"
                Else
                    strSQL &= " WHERE mm.mtgMeetingDate >= '" & FormatDate(dtpStartDate.Value, FormatDateType.DatabaseDate) _
                         & "' AND mm.mtgMeetingDate <= '" & FormatDate(dtpEndDate.Value, FormatDateType.DatabaseDate) & "'"
                End If
                strSQL &= " ORDER BY ma.mtgMeetingId"
                ' A new empty DataSet is passed so that Tables(0) afterwards can only hold the
                ' attendee query's result, not the minutes rows read above.
                dsReportSource = Nothing
                dsReportSource = New DataSet
                GetDataSet(dsReportSource, strSQL, SelectionType.None)
                If Not dsReportSource Is Nothing Then
                    If dsReportSource.Tables.Count > 0 Then
                        ' Every report row is scanned for each attendance row, so the work grows
                        ' with attendees times meetings. A non-numeric meeting ID becomes 0 and
                        ' then matches only a row whose repMeetingId equals 0.
                        For Each drReportData In dsReportSource.Tables(0).Rows
                            '   NOTE: we need to correlate the meeting from the minutes to the information
                            '   we already have on the meeting. 

                            '   Correlate the existing data 
                            intMeetingId = CInt(IIf(IsNumeric(drReportData.Item("mtgMeetingId")), drReportData.Item("mtgMeetingId"), 0))
                            ' repMeetingId holds a string and intMeetingId an Integer. The
                            ' late-bound = converts between them, so "42" matches 42.
                            For Each drReportItem In dtpReportData.Rows

                                '   If the meeting IDs match then we are interested in this record. 
                                If drReportItem.Item("repMeetingId") = intMeetingId Then
                                    ' Non-numeric attendee IDs and attended flags, including
                                    ' DBNull, fall back to "0", and a "0" in either causes the
                                    ' record to be skipped. Any other numeric attended value
                                    ' counts as attended.
                                    strAttendeeID = CType(IIf(IsNumeric(drReportData.Item("mtgAttendeeId")), drReportData.Item("mtgAttendeeId").ToString, "0"), String)
                                    strAttended = CType(IIf(IsNumeric(drReportData.Item("mtgAttendeeAttended")), drReportData.Item("mtgAttendeeAttended").ToString, "0"), String)
                                    '   Make sure the person attended the meeting and add them into the list of 
                                    '   attendees. 
                                    If strAttended <> "0" And strAttendeeID <> "0" Then
                                        '   Get the attendee's initials. 
                                        strType = CType(GetReferenceText(strAttendeeID, "mntPersonnel", False, 1), String)
                                        ' Initials build up in the row's attendees cell, each
                                        ' followed by a comma and a line break. Two attendees give
                                        ' "AB, " newline "CD, " newline, and the trailing
                                        ' separator is kept.
                                        strCostAttendees = CType(drReportItem.Item("repAttendees"), String)
                                        strCostAttendees = strCostAttendees & strType & ", " & vbCrLf
                                        '   Determine the cost of this user based on their rate, grade and the 
                                        '   length of the meeting. 
                                        '   The following function returns Nothing if the personnel do not have a
                                        '   type and/or have been deleted from the table. 
                                        decPersonnelCost = GetPersonnelCost(strAttendeeID)
                                        ' decMeetingCost here holds the meeting length in minutes
                                        ' read back from repCostColumn2, and decTotalMeetingCost
                                        ' holds the total so far from repCostColumn3. Val of an
                                        ' empty string gives 0.
                                        decMeetingCost = CDec(Val(drReportItem.Item("repCostColumn2")))
                                        decTotalMeetingCost = CDec(Val(drReportItem.Item("repCostColumn3")))
                                        ' A personnel cost of Nothing arrives as 0 in a Decimal,
                                        ' so an unknown cost or a meeting without both times adds
                                        ' nothing. Otherwise the cost is scaled by hours: a cost
                                        ' of 40 over 90 minutes adds 40 × 90 / 60 = 60, and a
                                        ' second attendee at 20 adds 30, for a total of 90.
                                        If decPersonnelCost <> 0 And decMeetingCost <> 0 Then
                                            decTotalMeetingCost += (decPersonnelCost * decMeetingCost) / 60
                                        End If
                                        drReportItem.Item("repAttendees") = strCostAttendees
                                        ' Each matched attendee rewrites both cost cells.
                                        ' repCostColumn1 gets the display text: the currency
                                        ' symbol then "90.00" for 90, or "1,234.50" for 1234.5.
                                        ' repCostColumn3 gets the raw total, which the next
                                        ' attendee of the same meeting adds to. A meeting whose
                                        ' attendees add nothing still shows 0.00.
                                        drReportItem.Item("repCostColumn1") = mstrCurrencySymbol & Format(decTotalMeetingCost, "#,##0.00")
                                        drReportItem.Item("repCostColumn3") = decTotalMeetingCost
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If

            ' Runs the same two passes as the programme/project list, adding an organisation-level
            ' name and a type label to each row. After the cost pass, overdue meeting tasks are
            ' appended to the same table.
            Case 2      '   Org Level list.

                '   Create a list of the minutes
                '   (I don't like using Access-type concatonation of strings, but this
                '   is the only option available at the moment.) 
                strReportName = "rptMeetingsOrganisationLevel"

                strSQL = "SELECT ms.mtgMeetingTitle, ms.mtgMeetingLevel, ms.mtgMeetingLevelId, " _
                      & "ms.mtgMeetingPurpose, ms.mtgMeetingFrequency, mm.mtgMeetingActualStart, " _
                      & "mm.mtgMeetingActualEnd, mm.mtgMeetingId  " _
                      & "FROM mtgMeetingMinutes mm LEFT JOIN mtgMeetingSequence ms " _
                      & "ON mm.mtgMeetingSequenceId = ms.mtgMeetingSequenceId "
                If mbAccessDatabase Then
                    strSQL &= " WHERE mtgMeetingDate >= #" & FormatDate(dtpStartDate.Value, FormatDateType.DatabaseDate) _
                         & "# AND mtgMeetingDate <= #" & FormatDate(dtpEndDate.Value, FormatDateType.DatabaseDate) & "#"
                Else
                    strSQL &= " WHERE mtgMeetingDate >= '" & FormatDate(dtpStartDate.Value, FormatDateType.DatabaseDate) _
                         & "' AND mtgMeetingDate <= '" & FormatDate(dtpEndDate.Value, FormatDateType.DatabaseDate) & "'"
                End If
                strSQL &= " ORDER BY ms.mtgMeetingLevel, ms.mtgMeetingLevelId"
                GetDataSet(dsReportSource, strSQL, SelectionType.None)
                If Not dsReportSource Is Nothing Then
                    If dsReportSource.Tables.Count > 0 Then
                        For Each drReportData In dsReportSource.Tables(0).Rows
                            strMeetingID = drReportData.Item("mtgMeetingId").ToString
                            strMeetingTitle = drReportData.Item("mtgMeetingTitle").ToString
                            strLevel = drReportData.Item("mtgMeetingLevel").ToString
                            strLevelID = drReportData.Item("mtgMeetingLevelId").ToString
                            strMeetingPurpose = drReportData.Item("mtgMeetingPurpose").ToString

                            ' ReportsRetrieveParentOrganisation resolves the organisation name
                            ' above the meeting's level. strAttendeeID is reused to carry the
                            ' "Organisation Level: " text into repOrgLevel.
                            strAttendeeID = ReportsRetrieveParentOrganisation(strLevel, strLevelID)
                            strAttendeeID = "Organisation Level: " & strAttendeeID

                            strReportName = ""
                            strAttended = ""
                            ' Here the name goes in without a label prefix, and strAttended is
                            ' reused for the type label placed in repType. An unknown level code
                            ' leaves both empty.
                            If strLevel = "PRG" Or strLevel = "SPG" Then
                                strReportName = ReportsRetrieveName("PRG", strLevelID)
                                strAttended = "Programme"
                            ElseIf strLevel = "PRJ" Or strLevel = "SPJ" Then
                                strReportName = ReportsRetrieveName("PRJ", strLevelID)
                                strAttended = "Project"
                            ElseIf strLevel = "INI" Then
                                '   Initiative
                                strReportName = ReportsRetrieveName("PRJ", strLevelID)
                                strAttended = "Initiative"
                            ElseIf strLevel = "ORG" Then
                                strReportName = ReportsRetrieveName("ORG", strLevelID)
                                strAttended = "Org. Level"
                            End If

                            strFrequency = drReportData.Item("mtgMeetingFrequency").ToString
                            strFrequency = CType(GetReferenceText(strFrequency, "mntFrequency", False, 0), String)
                            If strFrequency = "0" Then strFrequency = ""

                            datStart = CType(IIf(IsDate(drReportData.Item("mtgMeetingActualStart").ToString), drReportData.Item("mtgMeetingActualStart").ToString, Date.MinValue), Date)
                            datEnd = CType(IIf(IsDate(drReportData.Item("mtgMeetingActualEnd").ToString), drReportData.Item("mtgMeetingActualEnd").ToString, Date.MinValue), Date)
                            strLength = ""
                            decMinutes = 0
                            If datStart <> Nothing And datEnd <> Nothing Then
                                decMinutes = CDec(DateDiff(DateInterval.Minute, datStart, datEnd))
                                strLength = Format(decMinutes / 60, "#.##")
                                strLength = CType(IIf(strLength = "1", strLength & " hour", strLength & " hours"), String)
                            End If
                            If strLength = "" Then strLength = "n/a"

                            '   Create a new row.
                            drReportItem = dtpReportData.NewRow()
                            '   Add in details. 
                            drReportItem.Item("repMeetingId") = strMeetingID
                            drReportItem.Item("repOrgLevel") = strAttendeeID
                            drReportItem.Item("repType") = strAttended
                            drReportItem.Item("repProgName") = strReportName
                            drReportItem.Item("repMeetingTitle") = strMeetingTitle
                            drReportItem.Item("repFrequency") = strFrequency
                            drReportItem.Item("repLength") = strLength
                            drReportItem.Item("repPurpose") = strMeetingPurpose
                            drReportItem.Item("repAttendees") = ""
                            drReportItem.Item("repCostColumn1") = ""
                            drReportItem.Item("repCostColumn2") = decMinutes
                            drReportItem.Item("repCostColumn3") = ""
                            dtpReportData.Rows.Add(drReportItem)

                            '   Later... obtaining the attendees and cost of meeting.
                        Next
                    End If
                End If

                '   now run through each of the meetings, pulling out the cost information for the 
                '   meeting. 
                '   set up the list of meetings. 
                strSQL = "SELECT ma.mtgMeetingId, ma.mtgAttendeeId, ma.mtgAttendeeAttended " _
                     & " FROM mtgMeetingAttendee ma LEFT JOIN mtgMeetingMinutes mm ON ma.mtgMeetingId = mm.mtgMeetingId "
                ' The cost pass repeats the programme/project list logic line for line, so a
                ' change to costing has to be made in both places.
                If mbAccessDatabase Then
                    strSQL &= " WHERE mm.mtgMeetingDate >= #" & FormatDate(dtpStartDate.Value, FormatDateType.DatabaseDate) _
                         & "# AND mm.mtgMeetingDate <= #" & FormatDate(dtpEndDate.Value, FormatDateType.DatabaseDate) & "#"
                Else
                    strSQL &= " WHERE mm.mtgMeetingDate >= '" & FormatDate(dtpStartDate.Value, FormatDateType.DatabaseDate) _
                         & "' AND mm.mtgMeetingDate <= '" & FormatDate(dtpEndDate.Value, FormatDateType.DatabaseDate) & "'"
                End If
                strSQL &= " ORDER BY ma.mtgMeetingId"
                dsReportSource = Nothing
                dsReportSource = New DataSet
                GetDataSet(dsReportSource, strSQL, SelectionType.None)
                If Not dsReportSource Is Nothing Then
                    If dsReportSource.Tables.Count > 0 Then
                        For Each drReportData In dsReportSource.Tables(0).Rows
                            '   NOTE: we need to correlate the meeting from the minutes to the information
                            '   we already have on the meeting. 

                            '   Correlate the existing data 
                            intMeetingId = CInt(IIf(IsNumeric(drReportData.Item("mtgMeetingId")), drReportData.Item("mtgMeetingId"), 0))
                            For Each drReportItem In dtpReportData.Rows
                                '   If the meeting IDs match then we are interested in this record. 
                                If drReportItem.Item("repMeetingId") = intMeetingId Then
                                    strAttendeeID = CType(IIf(IsNumeric(drReportData.Item("mtgAttendeeId")), drReportData.Item("mtgAttendeeId").ToString, "0"), String)
                                    strAttended = CType(IIf(IsNumeric(drReportData.Item("mtgAttendeeAttended")), drReportData.Item("mtgAttendeeAttended").ToString, "0"), String)
                                    '   Make sure the person attended the meeting and add them into the list of 
                                    '   attendees. 
                                    If strAttended <> "0" And strAttendeeID <> "0" Then
                                        '   Get the attendee's initials. 
                                        strType = CType(GetReferenceText(strAttendeeID, "mntPersonnel", False, 1), String)
                                        strCostAttendees = CType(drReportItem.Item("repAttendees"), String)
                                        strCostAttendees = strCostAttendees & strType & ", " & vbCrLf
                                        '   Determine the cost of this user based on their rate, grade and the 
                                        '   length of the meeting. 
                                        '   The following function returns Nothing if the personnel do not have a
                                        '   type and/or have been deleted from the table. 
                                        decPersonnelCost = GetPersonnelCost(strAttendeeID)
                                        decMeetingCost = CDec(Val(drReportItem.Item("repCostColumn2")))
                                        decTotalMeetingCost = CDec(Val(drReportItem.Item("repCostColumn3")))
                                        If decPersonnelCost <> 0 And decMeetingCost <> 0 Then
                                            decTotalMeetingCost += (decPersonnelCost * decMeetingCost) / 60
                                        End If
                                        drReportItem.Item("repAttendees") = strCostAttendees
                                        drReportItem.Item("repCostColumn1") = mstrCurrencySymbol & Format(decTotalMeetingCost, "#,##0.00")
                                        drReportItem.Item("repCostColumn3") = decTotalMeetingCost
                                    End If
                                End If
                            Next
                        Next

                    End If
                End If

                ' 2 = Programmes/projects assigned to other 
                '     Bring through the following: (only the flaged tasks)
                ' repProgName = progamme/project name
                ' repDateColumn1 = date assigned to the flag
                ' repDateColumn2 = date task completed
                ' repPurpose = priority
                ' repActions = details (the comment from task list)
                ' repOwner = name of the person assigning the task.

                ' Get overdue tasks also on the report where this report is being run from a
                ' dashboard
                strReportName = "rptMeetingsOverdueTasks"
                '   Note the use of the OLE notation for the actionee 
                '   Note that we need to get the activity id as well as the level so we can work out
                '   the organisation level.
                strSQL = "SELECT t.tskAssignedDate, ms.mtgMeetingTitle, ms.mtgMeetingLevel, ms.mtgMeetingLevelId, " _
                     & "ma.mtgActionPriority, ma.mtgActionTargetDate, ma.mtgActionDetails, " _
                     & "ma.mtgActionOwner  " _
                     & "FROM (tskTaskList t LEFT JOIN mtgMeetingSequence ms ON t.tskAssociatedId = ms.mtgMeetingSequenceId)  " _
                     & "LEFT JOIN mtgMeetingAction ma ON t.tskChildTableItemId = ma.mtgActionId  " _
                     & "WHERE tskAssociatedType = 'MTG' AND tskTaskCompleted = 0 "
                ' Overdue tasks are appended after costing, so these rows get no attendees or
                ' cost. They fill only repProgName, the two date columns, repPurpose, repActions
                ' and repOwner; the other columns stay DBNull, whose ToString is empty. This query
                ' omits mtgActionCode, so no action reference is stored.
                If mbAccessDatabase Then
                    strSQL &= " AND Date() > mtgActionTargetDate "
                Else
                    strSQL &= " AND '" & FormatDate(Date.Today, FormatDateType.DatabaseDate) & "' > mtgActionTargetDate "
                End If
                strSQL &= " ORDER BY tskAssociatedId"
                ' A new DataSet is created without first setting the variable to Nothing; either
                ' way this query fills an empty DataSet.
                dsReportSource = New DataSet
                GetDataSet(dsReportSource, strSQL, SelectionType.None)
                If Not dsReportSource Is Nothing Then
                    If dsReportSource.Tables.Count > 0 Then
                        For Each drReportData In dsReportSource.Tables(0).Rows
                            '   Retrieve the meeting title. 
                            strMeetingTitle = drReportData.Item("mtgMeetingTitle").ToString

                            '   Retrieve the level at which meeting is held.
                            strLevel = drReportData.Item("mtgMeetingLevel").ToString
                            ' Same case-insensitive column lookup as in the overdue report.
                            strLevelID = drReportData.Item("mtgMeetingLevelID").ToString

                            '   Get the priority. This will need to be done via a lookup on the 
                            '   priority field in the mntPriority table. 
                            strPriority = drReportData.Item("mtgActionPriority").ToString
                            strPriority = CType(GetReferenceText(strPriority, "mntPriorityStatus", False, 0), String)
                            '   Manage the {None} option.
                            If strPriority = "0" Then strPriority = ""

                            '   Get the owner of the action. 
                            strReportName = drReportData.Item("mtgActionOwner").ToString
                            strInitials = GetPersonReportInitials(strReportName, False)

                            datStart = CType(IIf(IsDate(drReportData.Item("mtgActionTargetDate").ToString), drReportData.Item("mtgActionTargetDate").ToString, Date.MinValue), Date)
                            strAttendeeId = ""
                            If datStart <> Date.MinValue Then
                                strAttendeeId = FormatDate(datStart, FormatDateType.DisplayDate)
                            End If

                            datStart = CType(IIf(IsDate(drReportData.Item("tskAssignedDate").ToString), drReportData.Item("tskAssignedDate").ToString, Date.MinValue), Date)
                            strAttended = ""
                            If datStart <> Date.MinValue Then
                                strAttended = FormatDate(datStart, FormatDateType.DisplayDate)
                            End If

                            '   Get Programme / project level name if required.
                            strReportName = ""
                            If strLevel = "PRG" Or strLevel = "SPG" Then
                                '   Programme
                                strReportName = "Programme: " & ReportsRetrieveName("PRG", strLevelId)
                            ElseIf strLevel = "PRJ" Or strLevel = "SPJ" Then
                                '   Project
                                strReportName = "Project: " & ReportsRetrieveName("PRJ", strLevelId)
                            ElseIf strLevel = "INI" Then
                                '   Initiative
                                strReportName = "Initiative: " & ReportsRetrieveName("PRJ", strLevelId)
                            ElseIf strLevel = "ORG" Then
                                '   Organisation level.
                                strReportName = "Organisation: " & ReportsRetrieveName("ORG", strLevelId)
                            End If
                            '   Add in the call.
                            strReportName &= vbCrLf & "Meeting Title: " & drReportData.Item("mtgMeetingTitle").ToString

                            '   Create a new row.
                            drReportItem = dtpReportData.NewRow()
                            '   Add in details. 
                            drReportItem.Item("repProgName") = strReportName
                            '   Populate with the dates
                            drReportItem.Item("repDateColumn1") = strAttendeeId
                            ' In the Organisation Level table only repProgName and repPurpose of
                            ' these rows are printed. The dates, actions and owner they carry have
                            ' no column there.
                            drReportItem.Item("repDateColumn2") = strAttended
                            '   Add the priority
                            drReportItem.Item("repPurpose") = strPriority
                            '   Add in details. 
                            drReportItem.Item("repActions") = drReportData.Item("mtgActionDetails").ToString
                            '   Add the owner
                            drReportItem.Item("repOwner") = strInitials
                            '   Add the row into the dataset
                            dtpReportData.Rows.Add(drReportItem)

                        Next
                    End If
                End If

            ' Covers meeting tasks of the user whose ID is VelvidexUser.UserID, with any completion
            ' value other than 1, ordered by task target date. The date range is not used.
            Case 3      '   User tasks
                ' Rows are built as in the overdue report, except that repActions takes the task's
                ' own tskTaskDetails rather than the meeting action's details, and no action code
                ' is stored.
                strReportName = "rptMeetingsUserTasks"
                ' VelvidexUser.UserID is concatenated straight into the SQL text as the
                ' tskPersonId value.
                strSQL = "SELECT t.tskAssignedDate, t.tskTaskDetails, ms.mtgMeetingTitle, ms.mtgMeetingLevel, ms.mtgMeetingLevelId, " _
                     & "ma.mtgActionPriority, ma.mtgActionTargetDate, ma.mtgActionDetails, ma.mtgActionOwner  " _
                     & "FROM (tskTaskList t LEFT JOIN mtgMeetingSequence ms ON t.tskAssociatedId = ms.mtgMeetingSequenceId)  " _
                     & "LEFT JOIN mtgMeetingAction ma ON t.tskChildTableItemId = ma.mtgActionId  " _
                     & "WHERE tskAssociatedType = 'MTG' AND tskTaskCompleted <> 1  " _
                     & "AND tskPersonId = " & VelvidexUser.UserID
                strSQL &= " ORDER BY tskTargetDate"
                GetDataSet(dsReportSource, strSQL, SelectionType.None)
                ' AndAlso skips the table-count test when the DataSet is Nothing.
                If Not dsReportSource Is Nothing AndAlso dsReportSource.Tables.Count > 0 Then
                    '   Import data
                    '   Add in report.
                    For Each drReportData In dsReportSource.Tables(0).Rows
                        '   Retrieve the meeting title. 
                        strMeetingTitle = drReportData.Item("mtgMeetingTitle").ToString

                        '   Retrieve the level at which meeting is held.
                        strLevel = drReportData.Item("mtgMeetingLevel").ToString
                        strLevelID = drReportData.Item("mtgMeetingLevelID").ToString

                        '   Get the priority. This will need to be done via a lookup on the 
                        '   priority field in the mntPriority table. 
                        strPriority = drReportData.Item("mtgActionPriority").ToString
                        strPriority = CType(GetReferenceText(strPriority, "mntPriorityStatus", False, 0), String)
                        '   Manage the {None} option.
                        If strPriority = "0" Then strPriority = ""

                        '   Get the owner of the action. 
                        strReportName = drReportData.Item("mtgActionOwner").ToString
                        strInitials = GetPersonReportInitials(strReportName, False)

                        strAttendeeId = ""
                        datStart = CType(IIf(IsDate(drReportData.Item("mtgActionTargetDate").ToString), drReportData.Item("mtgActionTargetDate").ToString, Date.MinValue), Date)
                        If datStart <> Date.MinValue Then
                            strAttendeeId = FormatDate(datStart, FormatDateType.DisplayDate)
                        End If

                        strAttended = ""
                        datStart = CType(IIf(IsDate(drReportData.Item("tskAssignedDate").ToString), drReportData.Item("tskAssignedDate").ToString, Date.MinValue), Date)
                        If datStart <> Date.MinValue Then
                            strAttended = FormatDate(datStart, FormatDateType.DisplayDate)
                        End If

                        '   Get Programme / project level name if required.
                        strReportName = ""
                        If strLevel = "PRG" Or strLevel = "SPG" Then
                            strReportName = "Programme: " & ReportsRetrieveName("PRG", strLevelId)
                        ElseIf strLevel = "PRJ" Or strLevel = "SPJ" Then
                            strReportName = "Project: " & ReportsRetrieveName("PRJ", strLevelId)
                        ElseIf strLevel = "INI" Then
                            '   Initiative
                            strReportName = "Initiative: " & ReportsRetrieveName("PRJ", strLevelId)
                        ElseIf strLevel = "ORG" Then
                            strReportName = "Organisation: " & ReportsRetrieveName("ORG", strLevelId)
                        End If
                        '   Add in the call.
                        strReportName &= vbCrLf & "Meeting Title: " & drReportData.Item("mtgMeetingTitle").ToString

                        '   Create a new row.
                        drReportItem = dtpReportData.NewRow()
                        '   Add in details. 
                        drReportItem.Item("repProgName") = strReportName
                        '   Populate with the dates
                        drReportItem.Item("repDateColumn1") = strAttendeeId
                        ' Both dates follow the overdue report's layout: repDateColumn1 is the
                        ' target date and repDateColumn2 the assigned date.
                        drReportItem.Item("repDateColumn2") = strAttended
                        '   Add the priority
                        drReportItem.Item("repPurpose") = strPriority
                        '   Add in details. 
                        drReportItem.Item("repActions") = drReportData.Item("tskTaskDetails").ToString
                        '   Add the owner
                        drReportItem.Item("repOwner") = strInitials
                        '   Add the row into the dataset
                        dtpReportData.Rows.Add(drReportItem)
                    Next
                End If
        End Select

        '   Start Word
        Dim appWord As New Word.Application()
        ' Phase two: a new Word instance and blank document receive the report. Everything after
        ' this is typed at the insertion point of appWord.Selection, so each step depends on where
        ' the previous one left it.
        Dim docWord As Word.Document
        docWord = appWord.Documents.Add()

        '   Set margins, page orientation
        docWord.PageSetup.LeftMargin = 56
        docWord.PageSetup.TopMargin = 56
        docWord.PageSetup.RightMargin = 56
        ' Margins are in points: 56 points is about 0.78 inch or 1.98 cm, set on the left, top and
        ' right. The bottom margin stays at the document default. Landscape gives room for the
        ' wide tables.
        docWord.PageSetup.Orientation = Word.WdOrientation.wdOrientLandscape        '   Landscape
        '
        '   Determine style based on which report is being extracted through rather
        '   than reading the report name again here. 

        Select Case mintCurrentReport

            ' Seven columns, each filled by TypeText then MoveRight. Each row needs exactly one
            ' fewer MoveRight than its column count, or text shifts into the cells of the next
            ' row.
            Case 0      '   Overdue meeting action points (for the current user only). 
                With appWord
                    '    Set standard style
                    With .Selection.Font
                        ' The font set on the selection before typing applies to the heading;
                        ' underline is turned off again for the table header row.
                        .Name = "Arial"
                        .Size = 11
                        .Underline = Word.WdUnderline.wdUnderlineSingle
                        .Bold = CInt(Word.WdToggleVariant.wdTrue)
                    End With
                    .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter

                    ' The heading takes the current centred, bold, underlined style. The two
                    ' paragraph marks after it leave a blank line before the table.
                    .Selection.TypeText("Overdue Tasks")                    '   Heading
                    .Selection.TypeParagraph()										    '     Carriage return

                    .Selection.TypeParagraph()                              '   Drops down two lines; carriage return

                    '   Create table and define columns
                    .Selection.Tables.Add(.Selection.Range, 1, 7)
                    '   Format table, including column sizes
                    With .Selection.Tables(1)
                        '   Individual column widths
                        .Columns(1).PreferredWidth = 100    '   Meeting
                        ' These preferred widths total 670. Changing one changes the table's
                        ' overall width unless another is reduced to match.
                        .Columns(2).PreferredWidth = 50     '   Reference
                        .Columns(3).PreferredWidth = 250    '   Action
                        .Columns(4).PreferredWidth = 70     '   Actionee
                        .Columns(5).PreferredWidth = 70     '   Assigned
                        .Columns(6).PreferredWidth = 80     '   Target
                        .Columns(7).PreferredWidth = 50     '   Priority
                        '   Formatting for all the cells
                        .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                        ' The table is created with a single row. The header is typed into it, and
                        ' each data row is added as the loop below runs.
                        .Range.Cells.Height = 20            '   Minimum height - row will expand in case of wordwrapping text. 
                    End With

                    ' Selecting the whole first row makes the centring, no-underline and bold
                    ' settings apply to every header cell before any text is typed. The first
                    ' TypeText then lands in the first cell.
                    .Selection.SelectRow()                                        '   Select first row
                    '   Title headings
                    .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
                    .Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone
                    .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdTrue)
                    .Selection.TypeText("Meeting Title")
                    ' SelectCell re-selects the cell just typed into and bolds it again before
                    ' moving on. The remaining header cells keep the bold set on the whole row.
                    .Selection.SelectCell()
                    .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdTrue)
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Action ref.")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Action")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Actionee")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Date Created")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Target Completion Date")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Priority")

                    ' Each data row starts with MoveRight from the last filled cell. From the
                    ' table's last cell, Word appends a new row and moves into it, which is how
                    ' the table grows to one row per DataTable row. The new row copies the
                    ' formatting of the row above, so bold is switched off for the whole row
                    ' before typing.
                    For Each drReportData In dtpReportData.Rows
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.SelectRow()                                      '   Select next line
                        '   Set up bold for first item in row
                        .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdFalse)
                        'Title headings
                        .Selection.TypeText(drReportData.Item("repMeetingTitle").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repCostColumn1").ToString)       '   Action ref
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repActions").ToString)           '   Action
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repOwner").ToString)             '   Actionee
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        ' Date Created comes before Target Completion Date in the table, so
                        ' repDateColumn2 (assigned) is typed before repDateColumn1 (target).
                        .Selection.TypeText(drReportData.Item("repDateColumn2").ToString)       '   Assigned date
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repDateColumn1").ToString)       '   Target date
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repPurpose").ToString)       '   Priority
                    Next
                    '   Shade out header row, etc
                    With .Selection.Tables(1)
                        ' Shading is applied after all rows exist and only to row 1, so the data
                        ' rows added by MoveRight never copy it. The fixed number is the colour
                        ' value for the header background.
                        .Rows(1).Shading.BackgroundPatternColor = 14277081

                        '   Borders
                        With .Borders(Word.WdBorderType.wdBorderLeft)
                            ' The outer borders are half-point single black lines on all four
                            ' sides.
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderRight)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderTop)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderBottom)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        ' Inside borders at a quarter point are added only when the DataTable has
                        ' rows; an empty report skips them.
                        If dtpReportData.Rows.Count > 0 Then
                            With .Borders(Word.WdBorderType.wdBorderHorizontal)
                                .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                                .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                                .Color = Word.WdColor.wdColorBlack
                            End With
                            With .Borders(Word.WdBorderType.wdBorderVertical)
                                .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                                .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                                .Color = Word.WdColor.wdColorBlack
                            End With
                        End If
                    End With
                    '   Drops down a line
                    .Selection.MoveDown(Word.WdUnits.wdLine)
                    ' Moving down one line leaves the last table row, so the final paragraph mark
                    ' falls below the table.
                    .Selection.TypeParagraph()                                              '   Carriage return
                End With

            ' Fills each row from repProgName, repMeetingTitle, repFrequency, repLength,
            ' repPurpose, repAttendees and repCostColumn1 in that order. The cost cell shows the
            ' formatted text; the raw total in repCostColumn3 is not printed.
            Case 1      '   Programmes/Projects list
                With appWord
                    '   Set standard style
                    With .Selection.Font
                        .Name = "Arial"
                        .Size = 11
                        .Underline = Word.WdUnderline.wdUnderlineSingle
                        .Bold = CInt(Word.WdToggleVariant.wdTrue)
                    End With
                    '   Set standard alignment
                    .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter

                    .Selection.TypeText("Programme and Project Meetings List")
                    .Selection.TypeParagraph()										    '     Carriage return
                    .Selection.TypeParagraph()                              '   Drops down two lines; carriage return

                    '   Create table and define columns
                    .Selection.Tables.Add(.Selection.Range, 1, 7)

                    '   Format table, including column sizes
                    With .Selection.Tables(1)
                        '   Individual column widths
                        .Columns(1).PreferredWidth = 120
                        ' These preferred widths total 620.
                        .Columns(2).PreferredWidth = 80
                        .Columns(3).PreferredWidth = 80
                        .Columns(4).PreferredWidth = 60
                        .Columns(5).PreferredWidth = 120
                        .Columns(6).PreferredWidth = 90
                        .Columns(7).PreferredWidth = 70

                        '   Formatting for all the cells
                        .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                        .Range.Cells.Height = 20            '   Minimum height - row will expand in case of wordwrapping text. 
                    End With

                    .Selection.SelectRow()                                        '   Select first row
                    '   Title headings
                    .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                    .Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone
                    .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdTrue)
                    .Selection.TypeText("Name")
                    .Selection.SelectCell()
                    .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdTrue)
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Meeting Title")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Frequency")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Length of Meeting")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Purpose")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Attendees")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Cost")

                    For Each drReportData In dtpReportData.Rows
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.SelectRow()                                      '   Select next line
                        '   Set up bold for first item in row
                        .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdFalse)
                        'Title headings
                        .Selection.TypeText(drReportData.Item("repProgName").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repMeetingTitle").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repFrequency").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repLength").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repPurpose").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        ' The attendees text carries a line break after each name, so each
                        ' attendee appears on its own line and the row grows to fit.
                        .Selection.TypeText(drReportData.Item("repAttendees").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repCostColumn1").ToString)
                    Next
                    '   Shade out header row, etc
                    With .Selection.Tables(1)
                        .Rows(1).Shading.BackgroundPatternColor = 14277081

                        '   Borders
                        With .Borders(Word.WdBorderType.wdBorderLeft)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderRight)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderTop)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderBottom)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        If dtpReportData.Rows.Count > 0 Then
                            With .Borders(Word.WdBorderType.wdBorderHorizontal)
                                .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                                .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                                .Color = Word.WdColor.wdColorBlack
                            End With
                            With .Borders(Word.WdBorderType.wdBorderVertical)
                                .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                                .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                                .Color = Word.WdColor.wdColorBlack
                            End With
                        End If
                    End With
                    '   Drops down a line
                    .Selection.MoveDown(Word.WdUnits.wdLine)
                    .Selection.TypeParagraph()                                              '   Carriage return
                End With

            ' Nine columns, two more than the programme/project list, with repOrgLevel and repType
            ' in front. The overdue-task rows appended during the data phase are typed here too.
            Case 2      '   Org Level list.

                With appWord
                    ' Set standard style
                    With .Selection.Font
                        .Name = "Arial"
                        .Size = 11
                        .Underline = Word.WdUnderline.wdUnderlineSingle
                        .Bold = CInt(Word.WdToggleVariant.wdTrue)
                    End With
                    '   Set standard alignment
                    .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter

                    .Selection.TypeText("Organisation Level Meetings List")
                    .Selection.TypeParagraph()										    '     Carriage return
                    .Selection.TypeParagraph()                              '   Drops down two lines; carriage return

                    '   Create table and define columns
                    .Selection.Tables.Add(.Selection.Range, 1, 9)

                    '   Format table, including column sizes
                    With .Selection.Tables(1)
                        '   Individual column widths
                        .Columns(1).PreferredWidth = 90
                        ' These preferred widths total 710.
                        .Columns(2).PreferredWidth = 70
                        .Columns(3).PreferredWidth = 80
                        .Columns(4).PreferredWidth = 70
                        .Columns(5).PreferredWidth = 70
                        .Columns(6).PreferredWidth = 60
                        .Columns(7).PreferredWidth = 120
                        .Columns(8).PreferredWidth = 90
                        .Columns(9).PreferredWidth = 60

                        '   Formatting for all the cells
                        .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                        .Range.Cells.Height = 20            '   Minimum height - row will expand in case of wordwrapping text. 
                    End With

                    .Selection.SelectRow()                                        '   Select first row
                    '   Title headings
                    .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                    .Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone
                    .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdTrue)
                    ' Here the first cell is selected and bolded before its text is typed; the
                    ' other header layouts type the first text before SelectCell.
                    .Selection.SelectCell()
                    .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdTrue)
                    .Selection.TypeText("Org. Level")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Type")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Name")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Meeting Title")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Frequency")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Length of Meeting")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Purpose")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Attendees")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Cost")

                    ' Nine values per row, so each row has eight MoveRight calls after its first
                    ' TypeText.
                    For Each drReportData In dtpReportData.Rows
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.SelectRow()                                      '   Select next line
                        '   Set up bold for first item in row
                        .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdFalse)
                        'Title headings
                        .Selection.TypeText(drReportData.Item("repOrgLevel").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repType").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repProgName").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repMeetingTitle").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repFrequency").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repLength").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repPurpose").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repAttendees").ToString)
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repCostColumn1").ToString)
                    Next
                    '   Shade out header row, etc
                    With .Selection.Tables(1)
                        .Rows(1).Shading.BackgroundPatternColor = 14277081

                        '   Borders
                        With .Borders(Word.WdBorderType.wdBorderLeft)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderRight)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderTop)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderBottom)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        If dtpReportData.Rows.Count > 0 Then
                            With .Borders(Word.WdBorderType.wdBorderHorizontal)
                                .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                                .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                                .Color = Word.WdColor.wdColorBlack
                            End With
                            With .Borders(Word.WdBorderType.wdBorderVertical)
                                .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                                .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                                .Color = Word.WdColor.wdColorBlack
                            End With
                        End If
                    End With
                    '   Drops down a line
                    .Selection.MoveDown(Word.WdUnits.wdLine)
                    .Selection.TypeParagraph()                                              '   Carriage return
                End With

            ' Five columns: the target date first, then date created, priority, the task details
            ' text and the owner's initials.
            Case 3      '   User tasks
                With appWord
                    '   Set standard style
                    With .Selection.Font
                        .Name = "Arial"
                        ' The heading is typed at 14 points without underline. The size then drops
                        ' to 11 for the paragraph marks and the table.
                        .Size = 14
                        .Underline = Word.WdUnderline.wdUnderlineNone
                        .Bold = CInt(Word.WdToggleVariant.wdTrue)
                    End With
                    .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter

                    .Selection.TypeText("Meeting Actions")                  '   Heading
                    .Selection.Font.Size = 11
                    .Selection.TypeParagraph()										    '     Carriage return
                    .Selection.TypeParagraph()                              '   Drops down two lines; carriage return

                    '   Create table and define columns
                    .Selection.Tables.Add(.Selection.Range, 1, 5)

                    '   Format table, including column sizes
                    With .Selection.Tables(1)
                        '   Individual column widths
                        .Columns(1).PreferredWidth = 100
                        ' These widths total 710, with 400 of them in the Action column.
                        .Columns(2).PreferredWidth = 80
                        .Columns(3).PreferredWidth = 60
                        .Columns(4).PreferredWidth = 400
                        .Columns(5).PreferredWidth = 70

                        '   Formatting for all the cells
                        .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                        .Range.Cells.Height = 20        '   Minimum height - row will expand in case of wordwrapping text. 
                    End With


                    .Selection.SelectRow()                                        '   Select first row
                    '   Title headings
                    .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
                    .Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone
                    .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdTrue)
                    .Selection.TypeText("Target Completion Date")
                    .Selection.SelectCell()
                    .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdTrue)
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Date Created")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Priority")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Action")
                    .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                    .Selection.TypeText("Owner")

                    For Each drReportData In dtpReportData.Rows
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.SelectRow()                                      '   Select next line
                        '   Set up bold for first item in row
                        .Selection.Font.Bold = CInt(Word.WdToggleVariant.wdFalse)
                        '   Contents of cells in left-hand column
                        .Selection.TypeText(drReportData.Item("repDateColumn1").ToString)       '   Target date
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repDateColumn2").ToString)       '   Date created
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repPurpose").ToString)           '   Priority
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repActions").ToString)           '   Action
                        ' Left alignment is applied to the Action cell after its text is typed;
                        ' the other cells keep the centring carried down from the header row.
                        .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
                        .Selection.MoveRight(Word.WdUnits.wdCell)                   '   Skip
                        .Selection.TypeText(drReportData.Item("repOwner").ToString)             '   Owner
                    Next
                    '   Shade out header row, etc
                    With .Selection.Tables(1)
                        .Rows(1).Shading.BackgroundPatternColor = 14277081

                        '   Borders
                        With .Borders(Word.WdBorderType.wdBorderLeft)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderRight)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderTop)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        With .Borders(Word.WdBorderType.wdBorderBottom)
                            .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                            .LineWidth = Word.WdLineWidth.wdLineWidth050pt
                            .Color = Word.WdColor.wdColorBlack
                        End With
                        If dtpReportData.Rows.Count > 0 Then
                            With .Borders(Word.WdBorderType.wdBorderHorizontal)
                                .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                                .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                                .Color = Word.WdColor.wdColorBlack
                            End With
                            With .Borders(Word.WdBorderType.wdBorderVertical)
                                .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                                .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                                .Color = Word.WdColor.wdColorBlack
                            End With

                        End If
                    End With
                    .Selection.MoveDown(Word.WdUnits.wdLine)
                    .Selection.TypeParagraph()                                              '   Carriage return
                End With
        End Select


        '   Display word
        Me.Refresh()
        ' Zoom is set through the active window's pane before the window is shown.
        appWord.ActiveWindow.ActivePane.View.Zoom.Percentage = 100
        ' Making Word visible hands the unsaved document to the user; nothing here saves or closes
        ' it.
        appWord.Visible = True
        '   Release objects
        docWord = Nothing
        ' Setting these references to Nothing only releases this method's hold on them; Word keeps
        ' running with the document open.
        appWord = Nothing
        Cursor.Current = Cursors.Default
        ' Exit Sub stops the normal path from running into the error handler below.
        Exit Sub

ErrorHandler:
        ' Any runtime error after On Error, whether in the queries, the row building or the Word
        ' automation, jumps here and the remaining steps are not run. ExceptionHandler deals with
        ' the error and the method then ends.
        ExceptionHandler()

    End Sub
    ''' <summary>
    ''' Loads organisations, programmes and projects into one table with shared column aliases, so
    ''' the lookup helpers can scan a single list by aType and aID. The result is True only when
    ''' GetDataSet succeeds and at least one table comes back; otherwise the function's default
    ''' False makes DisplayReport stop with a message. DisplayReport passes the field itself ByRef,
    ''' so the field is what gets filled.
    ''' </summary>
    Private Function RetrieveTreeviewStructure(ByRef dsTreeviewData As DataSet) As Boolean

        '   ASSUMPTION: that the calling procedure will maintain and use the 
        '   dataset while a treeview node is expanded. This is required, for instance, 
        '   to populate a list of attendees. 

        Dim strSQL As String
        Dim strSimple As String

        ' Clear removes the rows left from a previous run in any existing tables before the query
        ' fills the DataSet again.
        dsTreeviewData.Clear()

        ' UNION merges the three sources, padding the columns a source lacks with '0' literals. To
        ' ReportsRetrieveParentOrganisation, '0' therefore means no parent or flag not set. Plain
        ' UNION also drops exact duplicate rows, and every later comparison uses ToString, so IDs
        ' are matched as text.
        strSimple = "SELECT 'ORG' as aType,orgOrganisationId as aID, orgOrganisationName as aName, orgParentOrgID as aParentOrg, " _
         & "'0'  as aParentProg, '0' as aParentProject, '0' as aSub, '0' as aInit FROM orgOrganisation UNION " _
         & " SELECT 'PRG' AS aType, prgProgrammeId as aID, prgProgrammeName as aName, prgProgParentOrgId as aParentOrg, " _
         & "prgProgParentProgId as aParentProg, '0' as aParentProject, prgProgSubProgramme as aSub, '0' as aInit " _
         & " FROM prgProgramme UNION " _
         & " SELECT 'PRJ' as aType, prjProjectId as aID, prjProjectName as aName, " _
         & " prjProjectParentOrgID as aParentOrg, prjProjectParentProgID as aParentProg, " _
         & "prjProjectParentProjectID as aParentProject, prjProjectSubProject as aSub, prjProjectInitiative as aInit " _
         & " FROM prjProject"

        strSQL = strSimple

        If GetDataSet(dsTreeviewData, strSQL, SelectionType.None) Then
            If Not dsTreeviewData Is Nothing Then
                If dsTreeviewData.Tables.Count > 0 Then
                    RetrieveTreeviewStructure = True
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the aName of the row whose aType and aID, as text, equal the arguments, or an empty
    ''' string when no row does. Every row is scanned and a later match overwrites an earlier one.
    ''' dsTreeviewData must already be loaded, because Tables(0) is read directly.
    ''' </summary>
    Private Function ReportsRetrieveName(ByVal strType As String, ByVal strID As String) As String

        Dim drData As DataRow
        Dim strName As String
        strName = ""
        For Each drData In dsTreeviewData.Tables(0).Rows
            If drData.Item("aType").ToString = strType Then
                If drData.Item("aID").ToString = strID Then
                    strName = drData.Item("aName").ToString
                End If
            End If
        Next
        ReportsRetrieveName = strName

    End Function
    ''' <summary>
    ''' Finds the organisation name above a meeting level, climbing at most one programme. ORG
    ''' returns its own name. INI and SPJ become PRJ and SPG becomes PRG, because initiatives and
    ''' sub-items live among the PRJ and PRG rows. Whenever the chain gives no usable name, the
    ''' default is the name of the organisation whose ID is "1".
    ''' </summary>
    Private Function ReportsRetrieveParentOrganisation(ByVal strType As String, ByVal strID As String) As String

        '   This function gets the name of the organisation to which the sequence
        '   is assigned. 

        Dim blnExit As Boolean = False
        Dim blnSub As Boolean
        Dim blnInit As Boolean
        Dim strOrgName As String
        Dim strNoOrg As String
        Dim strOrganisation As String
        Dim strProgramme As String
        Dim strProject As String
        Dim dr As DataRow

        If strType = "ORG" Then
            '   Now get the name of the programme
            strOrgName = ReportsRetrieveName("ORG", strID)
            ReportsRetrieveParentOrganisation = strOrgName
        Else

            '   Initiatives do not currently have parent organisations, which
            '   will be one ID further up the pecking order. 
            If strType = "INI" Then strType = "PRJ"
            If strType = "SPG" Then strType = "PRG"
            If strType = "SPJ" Then strType = "PRJ"

            '   Get the fall-back on which we need to default.
            strNoOrg = ReportsRetrieveName("ORG", "1")

            '   Get the ID of the parent programme. 
            For Each dr In dsTreeviewData.Tables(0).Rows
                ' The matched row's parent IDs and flags are copied out. If several rows match,
                ' the last one's values win. blnExit only records that a match was found.
                If dr.Item("aType").ToString = strType Then
                    If dr.Item("aID").ToString = strID Then
                        '   Get the parent programme
                        strOrganisation = dr.Item("aParentOrg").ToString
                        strProgramme = dr.Item("aParentProg").ToString
                        strProject = dr.Item("aParentProject").ToString
                        ' aSub and aInit count as set only when their text is exactly "1".
                        blnSub = CBool(IIf(dr.Item("aSub").ToString = "1", True, False))
                        blnInit = CBool(IIf(dr.Item("aInit").ToString = "1", True, False))
                        blnExit = True
                    End If
                End If
            Next

            ' With no matching row the default organisation name is returned, which is empty if no
            ' organisation has ID "1".
            If blnExit = False Then
                '   No record match: default to the organisation level assigned to the 
                '   first organisation. 
                ReportsRetrieveParentOrganisation = strNoOrg
                Exit Function
            End If

            '   A project/initiative or a programme can be allocated to a
            '   parent programme. 
            If strOrganisation <> "0" Then
                ' A direct parent organisation wins. If that ID has no organisation row, the
                ' default name is used.
                strOrgName = ReportsRetrieveName("ORG", strOrganisation)
                If strOrgName = "" Then strOrgName = strNoOrg
                ReportsRetrieveParentOrganisation = strOrgName
            ElseIf strType = "PRJ" And Not blnSub And Not strProgramme = "0" Then
                ' A project that is not a sub-project but has a parent programme takes that
                ' programme's parent organisation. For example, a project with aParentOrg "0",
                ' aParentProg "5" and aSub "0" looks up PRG 5; if its aParentOrg is "3", the
                ' result is the name of ORG 3. Only one level is climbed, so a programme whose own
                ' aParentOrg is "0" gives the default.
                strOrganisation = ReportsRetrieveParentOrgID("PRG", strProgramme)
                strOrgName = ReportsRetrieveName("ORG", strOrganisation)
                If strOrgName = "" Then strOrgName = strNoOrg
                ReportsRetrieveParentOrganisation = strOrgName
            ElseIf strType = "PRG" And blnSub And Not strProgramme = "0" Then
                ' A sub-programme with a parent programme likewise takes the parent programme's
                ' organisation.
                strOrganisation = ReportsRetrieveParentOrgID("PRG", strProgramme)
                strOrgName = ReportsRetrieveName("ORG", strOrganisation)
                If strOrgName = "" Then strOrgName = strNoOrg
                ReportsRetrieveParentOrganisation = strOrgName
            Else
                ' Every other case returns the default name, such as a sub-project without its own
                ' organisation, or a programme that has no parent programme or is not flagged as
                ' sub.
                ReportsRetrieveParentOrganisation = strNoOrg
            End If
        End If

    End Function
    ''' <summary>
    ''' Returns the first non-empty aParentOrg text for the given type and ID; "0" counts as
    ''' non-empty and is returned as is. With no match the function ends without assigning a result
    ''' and returns Nothing. The caller's name lookup then normally finds no organisation and falls
    ''' back to the default name.
    ''' </summary>
    Private Function ReportsRetrieveParentOrgID(ByVal strType As String, ByVal strID As String) As String
        Dim drData As DataRow
        Dim strName As String
        For Each drData In dsTreeviewData.Tables(0).Rows
            If drData.Item("aType").ToString = strType Then
                If drData.Item("aID").ToString = strID Then
                    strName = drData.Item("aParentOrg").ToString
                    ' An empty parent value, as from DBNull, is passed over so that a later
                    ' matching row can still supply one.
                    If strName <> "" Then
                        ReportsRetrieveParentOrgID = strName
                        Exit Function
                    End If
                End If
            End If
        Next
    End Function
#End Region

End Class
