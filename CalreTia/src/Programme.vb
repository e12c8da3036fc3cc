''' <summary>
''' Holds one programme record as private fields behind plain properties, and moves it to and from
''' the prgProgramme table. Retrieve reads one row, plus the parent organisation's name through a
''' join, into the fields and records the server time. Update writes every field back through a data
''' adapter and command builder. It refuses the save when the row's modified date is later than that
''' recorded time, and logs each successful save to the audit trail. Add is Update on a new row.
''' Remove deletes the programme and its PRG or SPG meeting records in one transaction. SETTINGS
''' chooses Access (OleDb) or SQL Server (SqlClient) for every call.
''' </summary>
Public Class Programme

    ''' <summary>
    ''' Leaves SETTINGS unchanged, so the provider flag and connection string that Update and Remove
    ''' read must already be set before this object is used.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>The form the main program uses: names the database for this and later calls, which all read SETTINGS.</summary>
    Public Sub New(ByVal bAccessDatabase As Boolean, ByVal strConn As String)
        Setup.UseDatabase(bAccessDatabase, strConn)
    End Sub
    ''' <summary>
    ''' Key of the loaded row. Retrieve sets it from the row, and a successful Add sets it from the
    ''' inserted row. Update and Remove take their key as an argument and do not read this field.
    ''' </summary>
    Private mintProgrammeId As Integer
    Private mstrProgrammeName As String
    Private mstrProgrammeCode As String
    ''' <summary>
    ''' Update writes this flag, mbProgSubProgramme and mbProgEssential to the row as Boolean
    ''' values.
    ''' </summary>
    Private mbProgDisabled As Boolean
    Private mintProgParentOrgID As Integer
    ''' <summary>
    ''' Filled only by Retrieve from the joined organisation table. Update never writes it, so
    ''' changing it does not reach the database.
    ''' </summary>
    Private mstrProgParentOrgName As String
    Private mintProgrammeStatus As Integer
    ''' <summary>
    ''' Percent complete, budget, costs, benefits and effort are Decimals. Retrieve turns a null
    ''' column into 0, so null and zero look the same once loaded.
    ''' </summary>
    Private mdecProgPercentComplete As Decimal
    Private mintProgrammeManager As Integer
    Private mintProgrammeDirector As Integer
    Private mintProgrammeFunding As Integer
    Private mstrProgFundingDetails As String
    Private mintProgPhases As Integer
    Private mbProgSubProgramme As Boolean
    Private mintProgParentProgID As Integer
    ''' <summary>
    ''' The six programme dates use Date.MinValue (Nothing in Visual Basic) to mean no date, and
    ''' Update stores that value as NULL.
    ''' </summary>
    Private mdatProgStartDate As Date
    Private mdatProgTargetDate As Date
    Private mdatProgForecastDate As Date
    Private mdatProgActualCompDate As Date
    Private mdatProgAnticipatedStartDate As Date
    Private mdatProgAnticipatedCompDate As Date
    Private mdecProgBudget As Decimal
    Private mintProgBudgetCurrency As Integer
    Private mdecProgCostToDate As Decimal
    Private mdecProgCostExpected As Decimal
    Private mdecProgCostActual As Decimal
    Private mdecProgBenefitExpected As Decimal
    Private mdecProgBenefitActual As Decimal
    Private mdecProgEffort As Decimal
    Private mstrProgBackground As String
    Private mstrProgNotes As String
    Private mbProgEssential As Boolean
    ''' <summary>
    ''' The four RAG strings and the priority factor are copied as text in both directions with no
    ''' check on their content. A null column loads as an empty string.
    ''' </summary>
    Private mstrProgOverallRAG As String
    Private mstrProgTimescaleRAG As String
    Private mstrProgBudgetRAG As String
    Private mstrProgQualityRAG As String
    Private mstrProgPriorityFactor As String
    ''' <summary>
    ''' Unlike the priority factor, which is text, the technical, risk and importance factors are
    ''' Integers, and a non-numeric stored value loads as 0.
    ''' </summary>
    Private mintProgTechnicalFactor As Integer
    Private mintProgRiskFactor As Integer
    Private mintProgImportanceFactor As Integer
    ''' <summary>
    ''' Server time at which this object last matched the stored row. It is set by Retrieve and
    ''' again after each successful Update. Update compares the row's prgProgModifiedDate with it to
    ''' detect a save by someone else.
    ''' </summary>
    Private mdatRecordRetrievedDate As Date
    ''' <summary>
    ''' Set only by Retrieve. Update stamps the row with server time but does not copy that stamp
    ''' back here.
    ''' </summary>
    Private mdatProgModifiedDate As Date
    ''' <summary>
    ''' Update writes this to prgProgModifiedBy and passes it to the audit trail as the acting user,
    ''' so it should be set before each save.
    ''' </summary>
    Private mintProgModifiedBy As Integer


    ''' <summary>
    ''' Changing this does not choose the row that Update writes; Update uses its intRefNumber
    ''' argument.
    ''' </summary>
    Public Property ProgrammeId() As Integer
        Get
            ProgrammeId = mintProgrammeId
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgrammeId = intNewValue
        End Set
    End Property

    Public Property ProgrammeName() As String
        Get
            ProgrammeName = mstrProgrammeName
        End Get
        Set(ByVal strNewValue As String)
            mstrProgrammeName = strNewValue
        End Set
    End Property

    Public Property ProgrammeCode() As String
        Get
            ProgrammeCode = mstrProgrammeCode
        End Get
        Set(ByVal strNewValue As String)
            mstrProgrammeCode = strNewValue
        End Set
    End Property

    Public Property ProgrammeStatus() As Integer
        Get
            ProgrammeStatus = mintProgrammeStatus
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgrammeStatus = intNewValue
        End Set
    End Property

    Public Property ProgDisabled() As Boolean
        Get
            ProgDisabled = mbProgDisabled
        End Get
        Set(ByVal bNewValue As Boolean)
            mbProgDisabled = bNewValue
        End Set
    End Property

    Public Property ProgParentOrgID() As Integer
        Get
            ProgParentOrgID = mintProgParentOrgID
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgParentOrgID = intNewValue
        End Set
    End Property

    Public Property ProgSubProgramme() As Boolean
        Get
            ProgSubProgramme = mbProgSubProgramme
        End Get
        Set(ByVal bNewValue As Boolean)
            mbProgSubProgramme = bNewValue
        End Set
    End Property

    Public Property ProgParentProgID() As Integer
        Get
            ProgParentProgID = mintProgParentProgID
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgParentProgID = intNewValue
        End Set
    End Property

    ''' <summary>
    ''' Display value from the organisation join. Update ignores it.
    ''' </summary>
    Public Property ProgParentOrgName() As String
        Get
            ProgParentOrgName = mstrProgParentOrgName
        End Get
        Set(ByVal strNewValue As String)
            mstrProgParentOrgName = strNewValue
        End Set
    End Property

    Public Property ProgPercentComplete() As Decimal
        Get
            ProgPercentComplete = mdecProgPercentComplete
        End Get
        Set(ByVal decNewValue As Decimal)
            mdecProgPercentComplete = decNewValue
        End Set
    End Property

    Public Property ProgrammeManager() As Integer
        Get
            ProgrammeManager = mintProgrammeManager
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgrammeManager = intNewValue
        End Set
    End Property

    Public Property ProgrammeDirector() As Integer
        Get
            ProgrammeDirector = mintProgrammeDirector
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgrammeDirector = intNewValue
        End Set
    End Property

    Public Property ProgrammeFunding() As Integer
        Get
            ProgrammeFunding = mintProgrammeFunding
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgrammeFunding = intNewValue
        End Set
    End Property

    Public Property ProgFundingDetails() As String
        Get
            ProgFundingDetails = mstrProgFundingDetails
        End Get
        Set(ByVal strNewValue As String)
            mstrProgFundingDetails = strNewValue
        End Set
    End Property

    Public Property ProgPhases() As Integer
        Get
            ProgPhases = mintProgPhases
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgPhases = intNewValue
        End Set
    End Property

    ''' <summary>
    ''' Nothing (Date.MinValue) here means no date and is saved as NULL. The same holds for the
    ''' other five programme date properties.
    ''' </summary>
    Public Property ProgStartDate() As Date
        Get
            ProgStartDate = mdatProgStartDate
        End Get
        Set(ByVal datNewValue As Date)
            mdatProgStartDate = datNewValue
        End Set
    End Property

    Public Property ProgTargetDate() As Date
        Get
            ProgTargetDate = mdatProgTargetDate
        End Get
        Set(ByVal datNewValue As Date)
            mdatProgTargetDate = datNewValue
        End Set
    End Property

    Public Property ProgForecastDate() As Date
        Get
            ProgForecastDate = mdatProgForecastDate
        End Get
        Set(ByVal datNewValue As Date)
            mdatProgForecastDate = datNewValue
        End Set
    End Property

    Public Property ProgActualCompDate() As Date
        Get
            ProgActualCompDate = mdatProgActualCompDate
        End Get
        Set(ByVal datNewValue As Date)
            mdatProgActualCompDate = datNewValue
        End Set
    End Property

    Public Property ProgAnticipatedStartDate() As Date
        Get
            ProgAnticipatedStartDate = mdatProgAnticipatedStartDate
        End Get
        Set(ByVal datNewValue As Date)
            mdatProgAnticipatedStartDate = datNewValue
        End Set
    End Property

    Public Property ProgAnticipatedCompDate() As Date
        Get
            ProgAnticipatedCompDate = mdatProgAnticipatedCompDate
        End Get
        Set(ByVal datNewValue As Date)
            mdatProgAnticipatedCompDate = datNewValue
        End Set
    End Property

    Public Property ProgBudget() As Decimal
        Get
            ProgBudget = mdecProgBudget
        End Get
        Set(ByVal decNewValue As Decimal)
            mdecProgBudget = decNewValue
        End Set
    End Property

    Public Property ProgBudgetCurrency() As Integer
        Get
            ProgBudgetCurrency = mintProgBudgetCurrency
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgBudgetCurrency = intNewValue
        End Set
    End Property

    Public Property ProgCostToDate() As Decimal
        Get
            ProgCostToDate = mdecProgCostToDate
        End Get
        Set(ByVal decNewValue As Decimal)
            mdecProgCostToDate = decNewValue
        End Set
    End Property

    Public Property ProgCostExpected() As Decimal
        Get
            ProgCostExpected = mdecProgCostExpected
        End Get
        Set(ByVal decNewValue As Decimal)
            mdecProgCostExpected = decNewValue
        End Set
    End Property

    Public Property ProgCostActual() As Decimal
        Get
            ProgCostActual = mdecProgCostActual
        End Get
        Set(ByVal decNewValue As Decimal)
            mdecProgCostActual = decNewValue
        End Set
    End Property

    Public Property ProgBenefitExpected() As Decimal
        Get
            ProgBenefitExpected = mdecProgBenefitExpected
        End Get
        Set(ByVal decNewValue As Decimal)
            mdecProgBenefitExpected = decNewValue
        End Set
    End Property

    Public Property ProgBenefitActual() As Decimal
        Get
            ProgBenefitActual = mdecProgBenefitActual
        End Get
        Set(ByVal decNewValue As Decimal)
            mdecProgBenefitActual = decNewValue
        End Set
    End Property

    Public Property ProgEffort() As Decimal
        Get
            ProgEffort = mdecProgEffort
        End Get
        Set(ByVal decNewValue As Decimal)
            mdecProgEffort = decNewValue
        End Set
    End Property

    Public Property ProgBackground() As String
        Get
            ProgBackground = mstrProgBackground
        End Get
        Set(ByVal strNewValue As String)
            mstrProgBackground = strNewValue
        End Set
    End Property

    Public Property ProgNotes() As String
        Get
            ProgNotes = mstrProgNotes
        End Get
        Set(ByVal strNewValue As String)
            mstrProgNotes = strNewValue
        End Set
    End Property

    Public Property ProgEssential() As Boolean
        Get
            ProgEssential = mbProgEssential
        End Get
        Set(ByVal bNewValue As Boolean)
            mbProgEssential = bNewValue
        End Set
    End Property

    Public Property ProgOverallRAG() As String
        Get
            ProgOverallRAG = mstrProgOverallRAG
        End Get
        Set(ByVal strNewValue As String)
            mstrProgOverallRAG = strNewValue
        End Set
    End Property

    Public Property ProgTimescaleRAG() As String
        Get
            ProgTimescaleRAG = mstrProgTimescaleRAG
        End Get
        Set(ByVal strNewValue As String)
            mstrProgTimescaleRAG = strNewValue
        End Set
    End Property

    Public Property ProgBudgetRAG() As String
        Get
            ProgBudgetRAG = mstrProgBudgetRAG
        End Get
        Set(ByVal strNewValue As String)
            mstrProgBudgetRAG = strNewValue
        End Set
    End Property

    Public Property ProgQualityRAG() As String
        Get
            ProgQualityRAG = mstrProgQualityRAG
        End Get
        Set(ByVal strNewValue As String)
            mstrProgQualityRAG = strNewValue
        End Set
    End Property

    ''' <summary>
    ''' Text, unlike the three Integer factor properties that follow.
    ''' </summary>
    Public Property ProgPriorityFactor() As String
        Get
            ProgPriorityFactor = mstrProgPriorityFactor
        End Get
        Set(ByVal strNewValue As String)
            mstrProgPriorityFactor = strNewValue
        End Set
    End Property

    Public Property ProgRiskFactor() As Integer
        Get
            ProgRiskFactor = mintProgRiskFactor
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgRiskFactor = intNewValue
        End Set
    End Property

    Public Property ProgImportanceFactor() As Integer
        Get
            ProgImportanceFactor = mintProgImportanceFactor
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgImportanceFactor = intNewValue
        End Set
    End Property

    Public Property ProgTechnicalFactor() As Integer
        Get
            ProgTechnicalFactor = mintProgTechnicalFactor
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgTechnicalFactor = intNewValue
        End Set
    End Property

    ''' <summary>
    ''' Setting this by hand moves the cut-off Update uses. A later value lets Update overwrite a
    ''' save made after the real load, and an earlier value causes refusals.
    ''' </summary>
    Public Property RecordRetrievedDate() As Date
        Get
            RecordRetrievedDate = mdatRecordRetrievedDate
        End Get
        Set(ByVal datNewValue As Date)
            mdatRecordRetrievedDate = datNewValue
        End Set
    End Property

    ''' <summary>
    ''' Reflects the stored stamp as of the last Retrieve. It is not refreshed by Update.
    ''' </summary>
    Public Property ProgModifiedDate() As Date
        Get
            ProgModifiedDate = mdatProgModifiedDate
        End Get
        Set(ByVal datNewValue As Date)
            mdatProgModifiedDate = datNewValue
        End Set
    End Property

    ''' <summary>
    ''' Passed to the audit trail by Update as the user who made the change.
    ''' </summary>
    Public Property ProgModifiedBy() As Integer
        Get
            ProgModifiedBy = mintProgModifiedBy
        End Get
        Set(ByVal intNewValue As Integer)
            mintProgModifiedBy = intNewValue
        End Set
    End Property

    ''' <summary>
    ''' Loads the row whose key is intRefNumber into every field and returns True. When no row has
    ''' that key, it returns False and the fields keep their earlier values. bRetrieveChildren does
    ''' not affect the result.
    ''' </summary>
    Public Function Retrieve(ByVal intRefNumber As Integer, Optional ByVal bRetrieveChildren As Boolean = False) As Boolean

        ' Any run-time error in the body jumps to ErrorHandler, which returns False.
        On Error GoTo ErrorHandler

        ' Receives the single joined row. It is released before a normal return.
        Dim dstRecSet As New DataSet
        Dim strSelectSQL As String

        'initialise return value to false
        Retrieve = False
        ' Refreshes SETTINGS.ServerDateTime, which is stored as RecordRetrievedDate below.
        RetrieveCurrentServerDateTime()

        'assign main variables
        strSelectSQL = "SELECT p.*, o.OrgOrganisationName FROM prgProgramme p " & _
                       " LEFT OUTER JOIN orgOrganisation o ON p.prgProgParentOrgId = o.orgOrganisationId " & _
                       " WHERE p.prgProgrammeId = " & intRefNumber
        ' The key is an Integer, so the concatenated WHERE clause can only name one numeric id.
        ' The LEFT OUTER JOIN keeps the programme row even when no organisation matches, and the
        ' missing name then loads as an empty string.
        RetrieveDataSet(dstRecSet, strSelectSQL, "prgProgramme")

        'fill member variables from the retrieved row
        If dstRecSet.Tables.Count > 0 Then
            ' An unknown key gives an empty table, so the fill is skipped and Retrieve stays
            ' False.
            If dstRecSet.Tables(0).Rows.Count > 0 Then
                With dstRecSet.Tables(0).Rows(0)
                    ' Assigned without the null guard that the other numeric columns get; the
                    ' value is converted to Integer implicitly.
                    mintProgrammeId = .Item("prgProgrammeId")
                    ' ToString turns a null column into an empty string, so text fields never hold
                    ' Nothing after a load.
                    mstrProgrammeName = .Item("prgProgrammeName").ToString
                    mstrProgrammeCode = .Item("prgProgrammeCode").ToString
                    ' Only a value whose text is "1" reads as True. Null and any other value read
                    ' as False. The same rule applies to prgProgSubProgramme and prgProgEssential.
                    mbProgDisabled = IIf(.Item("prgProgDisabled").ToString = "1", True, False)
                    ' IIf evaluates both branches, so the column is always read and its text
                    ' converted implicitly. Example: a null parent org id gives "", IsNumeric("")
                    ' is False, and the field becomes 0. A stored 12 gives "12" and becomes 12.
                    ' The integer columns below follow the same pattern.
                    mintProgParentOrgID = IIf(IsNumeric(.Item("prgProgParentOrgID").ToString), .Item("prgProgParentOrgID").ToString, 0)
                    mstrProgParentOrgName = .Item("orgOrganisationName").ToString
                    mbProgSubProgramme = IIf(.Item("prgProgSubProgramme").ToString = "1", True, False)
                    mintProgParentProgID = IIf(IsNumeric(.Item("prgProgParentProgID").ToString), .Item("prgProgParentProgID").ToString, 0)
                    mintProgrammeStatus = IIf(IsNumeric(.Item("prgProgrammeStatus").ToString), .Item("prgProgrammeStatus").ToString, 0)
                    ' Example: a stored 37.5 gives the text "37.5", which is numeric, so the
                    ' Decimal field becomes 37.5. A null gives 0.
                    mdecProgPercentComplete = IIf(IsNumeric(.Item("prgProgPercentComplete").ToString), .Item("prgProgPercentComplete").ToString, 0)
                    mintProgrammeManager = IIf(IsNumeric(.Item("prgProgrammeManager").ToString), .Item("prgProgrammeManager").ToString, 0)
                    mintProgrammeDirector = IIf(IsNumeric(.Item("prgProgrammeDirector").ToString), .Item("prgProgrammeDirector").ToString, 0)
                    mintProgrammeFunding = IIf(IsNumeric(.Item("prgProgrammeFunding").ToString), .Item("prgProgrammeFunding").ToString, 0)
                    mstrProgFundingDetails = .Item("prgProgFundingDetails").ToString
                    mintProgPhases = IIf(IsNumeric(.Item("prgProgPhases").ToString), .Item("prgProgPhases").ToString, 0)
                    ' A null column gives an empty string, which is not a date, so the member
                    ' becomes Date.MinValue. Update turns that back into NULL.
                    mdatProgStartDate = IIf(IsDate(.Item("prgProgStartDate").ToString), .Item("prgProgStartDate").ToString, CDate(Nothing))
                    ' Same rule as the start date: a null or non-date value loads as
                    ' Date.MinValue, which Update later writes back as NULL.
                    mdatProgTargetDate = IIf(IsDate(.Item("prgProgTargetDate").ToString), .Item("prgProgTargetDate").ToString, CDate(Nothing))
                    mdatProgForecastDate = IIf(IsDate(.Item("prgProgForecastDate").ToString), .Item("prgProgForecastDate").ToString, CDate(Nothing))
                    mdatProgActualCompDate = IIf(IsDate(.Item("prgProgActualCompDate").ToString), .Item("prgProgActualCompDate").ToString, CDate(Nothing))
                    mdatProgAnticipatedStartDate = IIf(IsDate(.Item("prgProgAnticipatedStartDate").ToString), .Item("prgProgAnticipatedStartDate").ToString, CDate(Nothing))
                    mdatProgAnticipatedCompDate = IIf(IsDate(.Item("prgProgAnticipatedCompDate").ToString), .Item("prgProgAnticipatedCompDate").ToString, CDate(Nothing))
                    ' The money and effort columns test the raw value with IsDBNull rather than
                    ' testing the text with IsNumeric. A null gives 0, and any other value is
                    ' converted from its text form.
                    mdecProgBudget = IIf(IsDBNull(.Item("prgProgBudget")), 0, .Item("prgProgBudget").ToString)
                    ' IsNumeric is applied to the raw value here, not to its text. DBNull is not
                    ' numeric, so a null currency also loads as 0.
                    mintProgBudgetCurrency = IIf(IsNumeric(.Item("prgProgBudgetCurrency")), .Item("prgProgBudgetCurrency").ToString, 0)
                    mdecProgCostToDate = IIf(IsDBNull(.Item("prgProgCostToDate")), 0, .Item("prgProgCostToDate").ToString)
                    mdecProgCostExpected = IIf(IsDBNull(.Item("prgProgCostExpected")), 0, .Item("prgProgCostExpected").ToString)
                    mdecProgCostActual = IIf(IsDBNull(.Item("prgProgCostActual")), 0, .Item("prgProgCostActual").ToString)
                    mdecProgBenefitExpected = IIf(IsDBNull(.Item("prgProgBenefitExpected")), 0, .Item("prgProgBenefitExpected").ToString)
                    mdecProgBenefitActual = IIf(IsDBNull(.Item("prgProgBenefitActual")), 0, .Item("prgProgBenefitActual").ToString)
                    mdecProgEffort = IIf(IsDBNull(.Item("prgProgEffort")), 0, .Item("prgProgEffort").ToString)
                    ' Trim also strips any spaces at either end of text the user saved.
                    mstrProgBackground = Trim(.Item("prgProgBackground").ToString)
                    mstrProgNotes = Trim(.Item("prgProgNotes").ToString)
                    ' RAG and priority values are copied as stored, with no check against a fixed
                    ' set.
                    mstrProgOverallRAG = .Item("prgProgOverallRAG").ToString
                    mstrProgTimescaleRAG = .Item("prgProgTimescaleRAG").ToString
                    mstrProgBudgetRAG = .Item("prgProgBudgetRAG").ToString
                    mstrProgQualityRAG = .Item("prgProgQualityRAG").ToString
                    mstrProgPriorityFactor = .Item("prgProgPriorityFactor").ToString
                    mbProgEssential = IIf(.Item("prgProgEssential").ToString = "1", True, False)
                    mintProgTechnicalFactor = IIf(IsNumeric(.Item("prgProgTechnicalFactor").ToString), .Item("prgProgTechnicalFactor").ToString, 0)
                    mintProgImportanceFactor = IIf(IsNumeric(.Item("prgProgImportanceFactor").ToString), .Item("prgProgImportanceFactor").ToString, 0)
                    mintProgRiskFactor = IIf(IsNumeric(.Item("prgProgRiskFactor").ToString), .Item("prgProgRiskFactor").ToString, 0)
                    ' The clock was read above, before the select ran. If another user saves
                    ' between the clock read and the select, the next Update sees a conflict and
                    ' is refused. That user's change is never silently overwritten.
                    mdatRecordRetrievedDate = SETTINGS.ServerDateTime
                    ' Kept for display only. The conflict check in Update reads the stamp fresh
                    ' from the database instead.
                    mdatProgModifiedDate = IIf(IsDate(.Item("prgProgModifiedDate").ToString), .Item("prgProgModifiedDate").ToString, CDate(Nothing))
                    mintProgModifiedBy = IIf(IsNumeric(.Item("prgProgModifiedBy").ToString), .Item("prgProgModifiedBy").ToString, 0)
                End With

                ' Set only after every column has been copied, so a True result means the whole
                ' row was loaded.
                Retrieve = True

            End If

        End If

        ' Disposing drops the loaded data. The fields already hold copies of every value.
        dstRecSet.Dispose()
        dstRecSet = Nothing

        Exit Function

ErrorHandler:

        Retrieve = False
        ' On any error, Retrieve returns False and control passes to ExceptionHandler; some fields
        ' may already hold new values.
        ExceptionHandler()
        Exit Function

    End Function

    ''' <summary>
    ''' Writes every field to the row with key intRefNumber, or inserts a new row when bNewItem is
    ''' True, then logs the change to the audit trail. It returns False without writing when the key
    ''' is 0 for an existing item, when no row has the key, when the conflict check fails, or on any
    ''' error. Only a True result writes an audit entry.
    ''' </summary>
    Public Function Update(ByVal intRefNumber As Integer, Optional ByVal bNewItem As Boolean = False) As Boolean

        On Error GoTo ErrorHandler

        ' Audit entry type and text, chosen by whether this is an insert.
        Dim strTrailType As String
        Dim strTrailDescription As String
        Dim strSelectSql As String
        Dim dstDBWelleRio As DataSet
        Dim drwCurrentRow As DataRow
        Dim datModifiedDate As Date
        Dim cnAccessWelleRio As OleDb.OleDbConnection
        Dim cnSQLWelleRio As SqlClient.SqlConnection
        Dim daAccessWelleRio As OleDb.OleDbDataAdapter
        Dim daSQLWelleRio As SqlClient.SqlDataAdapter
        Dim cmbAccessWelleRio As OleDb.OleDbCommandBuilder
        Dim cmbSQLWelleRio As SqlClient.SqlCommandBuilder

        dstDBWelleRio = New DataSet
        ' Starts at Date.MinValue, so a row with no stored modified date is never treated as
        ' changed by someone else.
        datModifiedDate = Nothing

        'initialies return value to false
        Update = False
        ' Refreshes server time so the row stamp and the audit entry share the current
        ' server time.
        RetrieveCurrentServerDateTime()

        'check to see if this is an existing row by looking at the reference number passed through
        'or the bNewRow flag as it is possible that the user has deleted all rows with the reference
        'number and we don't want to create a new one
        If intRefNumber = 0 And bNewItem = False Then
            ' Without this guard, a key of 0 would match no row and the save would silently do
            ' nothing.
            Exit Function
        End If

        '************************************************************************************
        ' set sql string, depending on whether we are adding or updating an existing row
        '************************************************************************************
        If bNewItem = True Then
            ' WHERE 1=0 returns no rows but still brings the table's schema. NewRow therefore gets
            ' every column, and the command builder can build the INSERT.
            strSelectSql = "SELECT * FROM prgProgramme WHERE 1=0"
        Else
            ' SELECT * brings every column, which the command builder needs to generate an UPDATE
            ' that covers all the fields written below.
            strSelectSql = "SELECT * FROM prgProgramme p WHERE p.prgProgrammeId = " & intRefNumber
        End If

        '****************************************************************************
        ' create connection, dataadapter and commandbuilder objects
        ' according to connection string - access or sql server
        '****************************************************************************
        If SETTINGS.IsAccessDb = True Then
            ' Access goes through OleDb and SQL Server through SqlClient. Each branch builds an
            ' adapter over the select and a command builder that derives the INSERT and UPDATE
            ' commands from it.
            cnAccessWelleRio = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            daAccessWelleRio = New OleDb.OleDbDataAdapter(strSelectSql, cnAccessWelleRio)
            cmbAccessWelleRio = New OleDb.OleDbCommandBuilder(daAccessWelleRio)
            ' Fill opens and closes the connection itself when it is closed, so no explicit Open
            ' is needed here.
            daAccessWelleRio.Fill(dstDBWelleRio, "prgProgramme")
        Else
            cnSQLWelleRio = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
            daSQLWelleRio = New SqlClient.SqlDataAdapter(strSelectSql, cnSQLWelleRio)
            cmbSQLWelleRio = New SqlClient.SqlCommandBuilder(daSQLWelleRio)
            daSQLWelleRio.Fill(dstDBWelleRio, "prgProgramme")
        End If

        If dstDBWelleRio.Tables.Count > 0 Then

            'if adding new record, initialise dataset for add
            If bNewItem = True Then
                ' The blank row gets RowState Added, so the adapter sends an INSERT for it. Its
                ' columns are then filled in exactly like an existing row's.
                drwCurrentRow = dstDBWelleRio.Tables(0).NewRow
                dstDBWelleRio.Tables(0).Rows.Add(drwCurrentRow)
            End If

            'update records retrieved from database with any changes made by other users since
            'tablescreen was loaded
            If dstDBWelleRio.Tables(0).Rows.Count > 0 Then
                ' Row 0 is either the single existing row or the blank row just added. An unknown
                ' key leaves the table empty, so nothing is written.
                With dstDBWelleRio.Tables(0).Rows(0)

                    ' A null or non-date stored value leaves datModifiedDate at Date.MinValue.
                    If IsDate(.Item("prgProgModifiedDate")) Then
                        datModifiedDate = .Item("prgProgModifiedDate")
                    End If

                    ' Stop if another save has stamped the row after this object was loaded. Both
                    ' times come from the server clock, so clients with different
                    ' local clocks still compare correctly. A record that was never retrieved has
                    ' a RecordRetrievedDate of Date.MinValue, so any stored modified date counts
                    ' as later and the save is refused. Retrieve, or a save by this object, must
                    ' therefore come before Update on an existing record.
                    If datModifiedDate > mdatRecordRetrievedDate Then
                        ' Example: loaded at 10:00 and stamped by another save at 10:05. Since
                        ' 10:05 > 10:00, the message shows and Update returns False with nothing
                        ' written. A new row has no stamp, and a new object has no load time, so
                        ' MinValue > MinValue is False and the insert goes ahead.
                        MsgBox("Current record has been modified by another user. Please re-apply changes then re-save record.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                        Exit Function
                    Else
                        ' Every column is overwritten from the fields, not just the changed ones,
                        ' so any field left unset on this object replaces the stored value.
                        .Item("prgProgrammeName") = mstrProgrammeName
                        .Item("prgProgrammeCode") = mstrProgrammeCode
                        .Item("prgProgDisabled") = mbProgDisabled
                        .Item("prgProgParentOrgID") = mintProgParentOrgID
                        .Item("prgProgParentProgID") = mintProgParentProgID
                        .Item("prgProgSubProgramme") = mbProgSubProgramme
                        .Item("prgProgrammeStatus") = mintProgrammeStatus
                        .Item("prgProgPercentComplete") = mdecProgPercentComplete
                        .Item("prgProgrammeManager") = mintProgrammeManager
                        .Item("prgProgrammeDirector") = mintProgrammeDirector
                        .Item("prgProgrammeFunding") = mintProgrammeFunding
                        .Item("prgProgFundingDetails") = mstrProgFundingDetails
                        .Item("prgProgPhases") = mintProgPhases
                        ' A date field equal to Nothing (Date.MinValue) is stored as NULL. IIf
                        ' returns Object, so both DBNull.Value and a Date can be assigned.
                        .Item("prgProgStartDate") = IIf(mdatProgStartDate = Nothing, DBNull.Value, mdatProgStartDate)
                        .Item("prgProgTargetDate") = IIf(mdatProgTargetDate = Nothing, DBNull.Value, mdatProgTargetDate)
                        .Item("prgProgForecastDate") = IIf(mdatProgForecastDate = Nothing, DBNull.Value, mdatProgForecastDate)
                        .Item("prgProgActualCompDate") = IIf(mdatProgActualCompDate = Nothing, DBNull.Value, mdatProgActualCompDate)
                        .Item("prgProgAnticipatedStartDate") = IIf(mdatProgAnticipatedStartDate = Nothing, DBNull.Value, mdatProgAnticipatedStartDate)
                        .Item("prgProgAnticipatedCompDate") = IIf(mdatProgAnticipatedCompDate = Nothing, DBNull.Value, mdatProgAnticipatedCompDate)
                        ' Decimal fields are written as they are. A field that loaded as 0 from a
                        ' null is saved back as 0, not NULL.
                        .Item("prgProgBudget") = mdecProgBudget
                        .Item("prgProgBudgetCurrency") = mintProgBudgetCurrency
                        .Item("prgProgCostToDate") = mdecProgCostToDate
                        .Item("prgProgCostExpected") = mdecProgCostExpected
                        .Item("prgProgCostActual") = mdecProgCostActual
                        .Item("prgProgBenefitExpected") = mdecProgBenefitExpected
                        .Item("prgProgBenefitActual") = mdecProgBenefitActual
                        .Item("prgProgEffort") = mdecProgEffort
                        If SETTINGS.IsAccessDb = True Then
                            ' For Access, an empty background or notes value is stored as a single
                            ' space. This also changes the member values, so after a save these
                            ' properties return " " rather than "". Retrieve trims them back to ""
                            ' when it reads them.
                            If mstrProgBackground = "" Then
                                mstrProgBackground = Space(1)
                            End If
                            If mstrProgNotes = "" Then
                                mstrProgNotes = Space(1)
                            End If
                        End If
                        ' Written after the Access adjustment above, so Access receives the single
                        ' space in place of an empty string.
                        .Item("prgProgBackground") = mstrProgBackground
                        .Item("prgProgNotes") = mstrProgNotes
                        .Item("prgProgEssential") = mbProgEssential
                        .Item("prgProgOverallRAG") = mstrProgOverallRAG
                        .Item("prgProgTimescaleRAG") = mstrProgTimescaleRAG
                        .Item("prgProgBudgetRAG") = mstrProgBudgetRAG
                        .Item("prgProgQualityRAG") = mstrProgQualityRAG
                        .Item("prgProgPriorityFactor") = mstrProgPriorityFactor
                        .Item("prgProgTechnicalFactor") = mintProgTechnicalFactor
                        .Item("prgProgRiskFactor") = mintProgRiskFactor
                        .Item("prgProgImportanceFactor") = mintProgImportanceFactor
                        ' Stamps the row with the server time refreshed at the start of this call.
                        ' The same value becomes RecordRetrievedDate below and the audit time.
                        .Item("prgProgModifiedDate") = SETTINGS.ServerDateTime
                        .Item("prgProgModifiedBy") = mintProgModifiedBy
                    End If

                End With

                'update database from dataset
                If SETTINGS.IsAccessDb = True Then
                    ' The RowUpdated handler is attached only for an insert, and only to this
                    ' adapter, which is discarded after the call.
                    If bNewItem = True Then
                        AddHandler daAccessWelleRio.RowUpdated, AddressOf OnRowUpdatedOleDBMainKey
                    End If
                    ' Sends the INSERT or UPDATE that matches the row's state. A database failure
                    ' raises an error that goes to ErrorHandler, with Update still False.
                    daAccessWelleRio.Update(dstDBWelleRio, "prgProgramme")
                    ' Closing is harmless here even though Fill and Update manage the connection
                    ' themselves.
                    cnAccessWelleRio.Close()
                    daAccessWelleRio.Dispose()
                    daAccessWelleRio = Nothing
                Else
                    If bNewItem = True Then
                        AddHandler daSQLWelleRio.RowUpdated, AddressOf OnRowUpdatedSQLMainKey
                    End If
                    ' Same as the Access branch, but through SqlClient, with the SQL Server
                    ' handler attached for inserts.
                    daSQLWelleRio.Update(dstDBWelleRio, "prgProgramme")
                    cnSQLWelleRio.Close()
                    daSQLWelleRio.Dispose()
                    daSQLWelleRio = Nothing
                End If

                Update = True
                ' The row now holds this save's stamp, so a later Update of this object is not
                ' taken for another user's change.
                mdatRecordRetrievedDate = SETTINGS.ServerDateTime

                If bNewItem = True Then
                    ' For an insert, the key is read from the dataset row after the adapter update
                    ' has raised RowUpdated through the handler attached above.
                    mintProgrammeId = dstDBWelleRio.Tables(0).Rows(0).Item("prgProgrammeId")
                    ' intRefNumber is ByVal, so this only makes the audit entry below carry the
                    ' new key; the caller's variable is unchanged.
                    intRefNumber = mintProgrammeId
                End If

            End If

        End If

        dstDBWelleRio.Dispose()
        dstDBWelleRio = Nothing

        ' Each early exit and each failure leaves Update False, so no audit entry is written for a
        ' refused or empty save.
        If Update = False Then
            Exit Function
        End If
        ' IIf returns Object, and the result is converted to String on assignment.
        strTrailDescription = IIf(bNewItem = True, "New programme created", "Main programme details updaded")
        ' "A" marks an insert and "U" an update of an existing programme.
        strTrailType = IIf(bNewItem = True, "A", "U")
        UpdateAuditTrail("PRG", intRefNumber, 0, 0, "prgProgramme", strTrailType, strTrailDescription, SETTINGS.ServerDateTime, mintProgModifiedBy)

        Exit Function

ErrorHandler:
        Update = False
        ' Any error, including one from the adapter update, returns False and passes control to
        ' ExceptionHandler without writing an audit entry.
        ExceptionHandler()
        Exit Function

    End Function

    ''' <summary>
    ''' Saves the current fields as a new row. On success, ProgrammeId holds the key of that row and
    ''' an "A" audit entry is written. Returns exactly what Update returns.
    ''' </summary>
    Public Function Add() As Boolean

        'initialise return value
        Add = False

        'call update function
        Add = Update(0, True)

    End Function

    ''' <summary>
    ''' Deletes programme intProgId together with its meeting records at level PRG or SPG, in one
    ''' transaction, then writes a "D" audit entry for intUser using the local clock rather than
    ''' server time. A key of 0 does nothing. On failure, every delete is rolled back and the error
    ''' is rethrown, so the audit entry is written only after a commit.
    ''' </summary>
    Public Sub Remove(ByVal intProgId As Integer, ByVal intUser As Integer)

        ' Declared before Try so the Catch and Finally blocks can reach the connection and
        ' transaction.
        Dim AccessConn As OleDb.OleDbConnection = Nothing
        Dim AccessTX As OleDb.OleDbTransaction = Nothing
        Dim SQLConn As SqlClient.SqlConnection = Nothing
        Dim SQLTX As SqlClient.SqlTransaction = Nothing

        If intProgId = 0 Then
            Exit Sub
        End If
        Try
            If SETTINGS.IsAccessDb = True Then
                ' The Access branch uses "delete table.*" with nested, parenthesised joins. The
                ' SQL Server branch runs the same seven deletes, in the same order, in T-SQL
                ' syntax.
                AccessConn = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
                AccessConn.Open()
                AccessTX = AccessConn.BeginTransaction()
                Dim Cmd As New OleDb.OleDbCommand
                Cmd.Connection = AccessConn
                ' Every command must be enlisted in the open transaction, or the provider refuses
                ' to run it on this connection.
                Cmd.Transaction = AccessTX
                Cmd.CommandType = CommandType.Text

                ' Deletes run from the deepest child upward. Action updates are found through
                ' their action and that action's sequence, so they go first, then actions,
                ' attendees, minutes and documents, then the sequences themselves. Removing a
                ' sequence earlier would leave these joins nothing to match, and the child rows
                ' would remain.
                Cmd.CommandText = "delete mtgMeetingActionUpdate.* from mtgMeetingActionUpdate inner join " + _
                                      "(mtgMeetingAction inner join mtgMeetingSequence on " + _
                                      "mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " + _
                                      "on mtgMeetingAction.mtgActionId = mtgMeetingActionUpdate.mtgActionId where " + _
                                      "(mtgMeetingSequence.mtgMeetingLevel = 'PRG' or " + _
                                      "mtgMeetingSequence.mtgMeetingLevel = 'SPG') and mtgMeetingSequence.mtgMeetingLevelId = " + intProgId.ToString
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "delete mtgMeetingAction.* from mtgMeetingAction inner join " + _
                                      "mtgMeetingSequence on mtgMeetingAction.mtgMeetingSequenceId = " + _
                                      "mtgMeetingSequence.mtgMeetingSequenceId where " + _
                                      "(mtgMeetingSequence.mtgMeetingLevel = 'PRG' or " + _
                                      "mtgMeetingSequence.mtgMeetingLevel = 'SPG') and mtgMeetingSequence.mtgMeetingLevelId = " + intProgId.ToString
                Cmd.ExecuteNonQuery()

                ' Attendees are reached through their minutes, so they must go before the minutes
                ' delete that follows.
                Cmd.CommandText = "delete mtgMeetingAttendee.* from mtgMeetingAttendee inner join " + _
                                      "(mtgMeetingMinutes inner join mtgMeetingSequence on " + _
                                      "mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " + _
                                      "on mtgMeetingMinutes.mtgMeetingId = mtgMeetingAttendee.mtgMeetingId where " + _
                                      "(mtgMeetingSequence.mtgMeetingLevel = 'PRG' or " + _
                                      "mtgMeetingSequence.mtgMeetingLevel = 'SPG') and mtgMeetingSequence.mtgMeetingLevelId = " + intProgId.ToString
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "delete mtgMeetingMinutes.* from mtgMeetingMinutes inner join " + _
                                      "mtgMeetingSequence on mtgMeetingMinutes.mtgMeetingSequenceId = " + _
                                      "mtgMeetingSequence.mtgMeetingSequenceId where " + _
                                      "(mtgMeetingSequence.mtgMeetingLevel = 'PRG' or " + _
                                      "mtgMeetingSequence.mtgMeetingLevel = 'SPG') and mtgMeetingSequence.mtgMeetingLevelId = " + intProgId.ToString
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "delete mtgMeetingDocument.* from mtgMeetingDocument inner join " + _
                                      "mtgMeetingSequence on mtgMeetingDocument.mtgMeetingSequenceId = " + _
                                      "mtgMeetingSequence.mtgMeetingSequenceId where " + _
                                      "(mtgMeetingSequence.mtgMeetingLevel = 'PRG' or " + _
                                      "mtgMeetingSequence.mtgMeetingLevel = 'SPG') and mtgMeetingSequence.mtgMeetingLevelId = " + intProgId.ToString
                Cmd.ExecuteNonQuery()

                ' Runs only after every table that joins through mtgMeetingSequence has been
                ' cleared.
                Cmd.CommandText = "delete mtgMeetingSequence.* from mtgMeetingSequence where " + _
                          "(mtgMeetingSequence.mtgMeetingLevel = 'PRG' or mtgMeetingSequence.mtgMeetingLevel = 'SPG') " + _
                          "and mtgMeetingSequence.mtgMeetingLevelId = " + intProgId.ToString
                Cmd.ExecuteNonQuery()

                ' The programme row goes last, after all the meeting records tied to its id.
                Cmd.CommandText = "delete prgProgramme.* from prgProgramme where prgProgramme.prgProgrammeId = " + intProgId.ToString
                Cmd.ExecuteNonQuery()

                ' Makes all seven deletes permanent together. Until this point, none of them is
                ' visible to other connections.
                AccessTX.Commit()

            Else
                SQLConn = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
                SQLConn.Open()
                SQLTX = SQLConn.BeginTransaction()
                Dim Cmd As New SqlClient.SqlCommand
                Cmd.Connection = SQLConn
                Cmd.Transaction = SQLTX
                Cmd.CommandType = CommandType.Text

                ' Same seven steps and order as the Access branch, using SQL Server's "delete
                ' alias from ... inner join" form.
                Cmd.CommandText = "delete mtgMeetingActionUpdate from mtgMeetingActionUpdate inner join mtgMeetingAction " + _
                                  "on (mtgMeetingAction.mtgActionId = mtgMeetingActionUpdate.mtgActionId) inner join " + _
                                  "mtgMeetingSequence on (mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " + _
                                  "where (mtgMeetingLevel = 'PRG' or mtgMeetingLevel = 'SPG') and mtgMeetingLevelId = " + intProgId.ToString()
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "delete mtgMeetingAction from mtgMeetingAction inner join mtgMeetingSequence " + _
                                  "on (mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " + _
                                  "where (mtgMeetingLevel = 'PRG' or mtgMeetingLevel = 'SPG') and mtgMeetingLevelId = " + intProgId.ToString()
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "delete mtgMeetingAttendee from mtgMeetingAttendee inner join mtgMeetingMinutes " + _
                                  "on (mtgMeetingMinutes.mtgMeetingId = mtgMeetingAttendee.mtgMeetingId) inner join " + _
                                  "mtgMeetingSequence on (mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " + _
                                  "where (mtgMeetingLevel = 'PRG' or mtgMeetingLevel = 'SPG') and mtgMeetingLevelId = " + intProgId.ToString()
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "delete mtgMeetingMinutes from mtgMeetingMinutes inner join mtgMeetingSequence " + _
                                  "on (mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " + _
                                  "where (mtgMeetingLevel = 'PRG' or mtgMeetingLevel = 'SPG') and mtgMeetingLevelId = " + intProgId.ToString()
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "delete mtgMeetingDocument from mtgMeetingDocument " + _
                    "inner join mtgMeetingSequence on (mtgMeetingDocument.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " + _
                    "where (mtgMeetingLevel = 'PRG' or mtgMeetingLevel = 'SPG') and mtgMeetingLevelId = " + intProgId.ToString()
                Cmd.ExecuteNonQuery()

                Cmd.CommandText = "delete mtgMeetingSequence from mtgMeetingSequence where " + _
                                  "(mtgMeetingLevel = 'PRG' or mtgMeetingLevel = 'SPG') and mtgMeetingLevelId = " + intProgId.ToString()
                Cmd.ExecuteNonQuery()

                ' The programme row is removed last, as in the Access branch.
                Cmd.CommandText = "delete prgProgramme from prgProgramme where prgProgrammeId = " + intProgId.ToString()
                Cmd.ExecuteNonQuery()

                ' Commits all seven deletes as one unit.
                SQLTX.Commit()

            End If

        Catch ex As Exception
            ' Rolls back whatever deletes have already run, leaving the programme and its meetings
            ' exactly as they were.
            If SETTINGS.IsAccessDb = True Then
                If AccessTX IsNot Nothing Then
                    AccessTX.Rollback()
                End If
            Else
                If SQLTX IsNot Nothing Then
                    SQLTX.Rollback()
                End If
            End If

            ' Rethrows the original exception to the caller, which also skips the audit entry.
            Throw

        Finally
            ' Runs after both commit and rollback, so the connection is closed whichever way the
            ' deletes end.
            If SETTINGS.IsAccessDb = True Then
                If AccessConn.State = ConnectionState.Open Then
                    AccessConn.Close()
                End If
            Else
                If SQLConn.State = ConnectionState.Open Then
                    SQLConn.Close()
                End If
            End If
        End Try

        'audit delete to audit trail
        UpdateAuditTrail("PRG", intProgId, 0, 0, "prgProgramme", "D", "Programme deleted.", System.DateTime.Now, intUser)

    End Sub

End Class
