' Holds one project record in memory and moves it to and from the prjProject table, using OleDb
' for an Access database or SqlClient for SQL Server as SETTINGS selects. Retrieve reads one row,
' joined to its programme and organisation, into the private fields the properties expose; callers
' then change properties and call Update to write them back, or Add to insert them as a new row.
' Retrieve and Update share a timestamp: Retrieve records server time when it reads, and Update
' refuses to save if the stored modified date is later, so an existing row should be retrieved
' before it is updated. Remove deletes a project and its meeting records in one transaction,
' independent of the loaded fields, and completed saves and deletes also write an audit trail
' entry. Option Strict Off allows the implicit conversions used throughout, such as assigning the
' Object result of IIf straight to Boolean, Integer and Date fields.
Option Strict Off
Option Explicit On

Public Class Project

    ''' <summary>
    ''' Leaves the database choice as it is, so SETTINGS must already name a database, for example
    ''' from an earlier instance built with the other constructor, before any method of this
    ''' instance runs.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>The form the main program uses: names the database for this and later calls, which all read SETTINGS.</summary>
    Public Sub New(ByVal bAccessDatabase As Boolean, ByVal strConn As String)
        Setup.UseDatabase(bAccessDatabase, strConn)
    End Sub

    'Standard data class for complex items in database
    'A recordset

    Private dsProject As DataSet

    ''' <summary>
    ''' Key of the loaded row, filled by Retrieve and by Add. Update chooses its row from its
    ''' intRefNumber argument, not from this field.
    ''' </summary>
    Private mintProjectId As Integer
    Private mstrProjectName As String
    Private mstrProjectCode As String
    Private mbProjectDisabled As Boolean
    Private mbProjectInitiative As Boolean
    Private mintProjectParentProgID As Integer
    Private mintProjectParentOrgID As Integer
    ''' <summary>
    ''' These names, and the programme currency below, come only from the joins in Retrieve; Update
    ''' never writes them back, so changing them has no effect on the database.
    ''' </summary>
    Private mstrProjectParentProgName As String
    Private mstrProjectParentOrgName As String
    ''' <summary>
    ''' Integer codes such as status, manager, director, funding and phase come back as 0 when their
    ''' column is empty or not numeric, so 0 also stands for no value.
    ''' </summary>
    Private mintProjectStatus As Integer
    ''' <summary>
    ''' Held as a Decimal with no range check in either direction; whatever is stored is loaded and
    ''' saved unchanged.
    ''' </summary>
    Private mdecProjectPercentComplete As Decimal
    Private mintProjectManager As Integer
    Private mintProjectDirector As Integer
    Private mintProjectFunding As Integer
    Private mstrProjectFundingDetails As String
    Private mintProjectPhase As Integer
    Private mbProjectSubProject As Boolean
    Private mintProjectParentProjectID As Integer
    ''' <summary>
    ''' Each date field uses the Date default to mean empty: Retrieve sets that default for a
    ''' missing or unparseable date, and Update writes the default back as DBNull, so an empty
    ''' column survives a load and save unchanged.
    ''' </summary>
    Private mdatProjectStartDate As Date
    Private mdatProjectTargetDate As Date
    Private mdatProjectForecastDate As Date
    Private mdatProjectActualCompDate As Date
    Private mdatProjectAnticipatedStartDate As Date
    Private mdatProjectAnticipatedCompDate As Date
    Private mdecProjectBudget As Decimal
    Private mintProjectBudgetCurrency As Integer
    ''' <summary>
    ''' Currency of the parent programme, read from the programme join; it becomes 0 when the
    ''' project has no programme.
    ''' </summary>
    Private mintProjectParentProgCurrency As Integer
    Private mdecProjectCostToDate As Decimal
    Private mbProjectCostToDateOverride As Boolean
    Private mdecProjectCostExpected As Decimal
    Private mdecProjectCostActual As Decimal
    Private mdecProjectBenefitExpected As Decimal
    Private mdecProjectBenefitActual As Decimal
    Private mdecProjectEffortInitial As Decimal
    Private mdecProjectEffortForecast As Decimal
    Private mdecProjectEffortToDate As Decimal
    Private mdecProjectEffortActual As Decimal
    Private mstrProjectBackground As String
    Private mstrProjectNotes As String
    Private mstrProjectAim As String
    Private mstrProjectDependencyNotes As String
    Private mbProjectPlan As Boolean
    Private mstrProjectPlanFile As String
    Private mbProjectEssential As Boolean
    Private mstrProjectOverallRAG As String
    Private mstrProjectTimescaleRAG As String
    Private mstrProjectBudgetRAG As String
    Private mstrProjectQualityRAG As String
    ''' <summary>
    ''' Kept as text, unlike the three integer factors below, and copied as is in both directions
    ''' without conversion.
    ''' </summary>
    Private mstrProjectPriorityFactor As String
    Private mintProjectTechnicalFactor As Integer
    Private mintProjectRiskFactor As Integer
    Private mintProjectImportanceFactor As Integer
    ''' <summary>
    ''' Server time of the last Retrieve or successful Update. Update compares the row's stored
    ''' modified date against this value to detect a save made by someone else since this object
    ''' read the row.
    ''' </summary>
    Private mdatRecordRetrievedDate As Date
    ''' <summary>
    ''' Filled only by Retrieve; Update stamps the row with server time but leaves this field
    ''' holding the date that was loaded.
    ''' </summary>
    Private mdatProjectModifiedDate As Date
    ''' <summary>
    ''' Written to the row by Update and passed to the audit trail, so callers must set it to the
    ''' saving user before calling Update or Add.
    ''' </summary>
    Private mintProjectModifiedBy As Integer

    Property ProjectId() As Integer
        Get
            ProjectId = mintProjectId
        End Get
        Set(ByVal Value As Integer)
            mintProjectId = Value
        End Set
    End Property

    Property ProjectName() As String
        Get
            ProjectName = mstrProjectName
        End Get
        Set(ByVal Value As String)
            mstrProjectName = Value
        End Set
    End Property

    Property ProjectCode() As String
        Get
            ProjectCode = mstrProjectCode
        End Get
        Set(ByVal Value As String)
            mstrProjectCode = Value
        End Set
    End Property

    Property ProjectStatus() As Integer
        Get
            ProjectStatus = mintProjectStatus
        End Get
        Set(ByVal Value As Integer)
            mintProjectStatus = Value
        End Set
    End Property

    Property ProjectDisabled() As Boolean
        Get
            ProjectDisabled = mbProjectDisabled
        End Get
        Set(ByVal Value As Boolean)
            mbProjectDisabled = Value
        End Set
    End Property

    Property ProjectInitiative() As Boolean
        Get
            ProjectInitiative = mbProjectInitiative
        End Get
        Set(ByVal Value As Boolean)
            mbProjectInitiative = Value
        End Set
    End Property

    Property ProjectParentProgID() As Integer
        Get
            ProjectParentProgID = mintProjectParentProgID
        End Get
        Set(ByVal Value As Integer)
            mintProjectParentProgID = Value
        End Set
    End Property

    Property ProjectParentOrgID() As Integer
        Get
            ProjectParentOrgID = mintProjectParentOrgID
        End Get
        Set(ByVal Value As Integer)
            mintProjectParentOrgID = Value
        End Set
    End Property

    Property ProjectParentProgName() As String
        Get
            ProjectParentProgName = mstrProjectParentProgName
        End Get
        Set(ByVal Value As String)
            mstrProjectParentProgName = Value
        End Set
    End Property

    Property ProjectParentOrgName() As String
        Get
            ProjectParentOrgName = mstrProjectParentOrgName
        End Get
        Set(ByVal Value As String)
            mstrProjectParentOrgName = Value
        End Set
    End Property

    Property ProjectSubProject() As Boolean
        Get
            ProjectSubProject = mbProjectSubProject
        End Get
        Set(ByVal Value As Boolean)
            mbProjectSubProject = Value
        End Set
    End Property

    Property ProjectParentProjectID() As Integer
        Get
            ProjectParentProjectID = mintProjectParentProjectID
        End Get
        Set(ByVal Value As Integer)
            mintProjectParentProjectID = Value
        End Set
    End Property


    Property ProjectPercentComplete() As Decimal
        Get
            ProjectPercentComplete = mdecProjectPercentComplete
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectPercentComplete = Value
        End Set
    End Property

    Property ProjectManager() As Integer
        Get
            ProjectManager = mintProjectManager
        End Get
        Set(ByVal Value As Integer)
            mintProjectManager = Value
        End Set
    End Property

    Property ProjectDirector() As Integer
        Get
            ProjectDirector = mintProjectDirector
        End Get
        Set(ByVal Value As Integer)
            mintProjectDirector = Value
        End Set
    End Property

    Property ProjectFunding() As Integer
        Get
            ProjectFunding = mintProjectFunding
        End Get
        Set(ByVal Value As Integer)
            mintProjectFunding = Value
        End Set
    End Property

    Property ProjectFundingDetails() As String
        Get
            ProjectFundingDetails = mstrProjectFundingDetails
        End Get
        Set(ByVal Value As String)
            mstrProjectFundingDetails = Value
        End Set
    End Property

    Property ProjectPhase() As Integer
        Get
            ProjectPhase = mintProjectPhase
        End Get
        Set(ByVal Value As Integer)
            mintProjectPhase = Value
        End Set
    End Property

    Property ProjectStartDate() As Date
        Get
            ProjectStartDate = mdatProjectStartDate
        End Get
        Set(ByVal Value As Date)
            mdatProjectStartDate = Value
        End Set
    End Property

    Property ProjectTargetDate() As Date
        Get
            ProjectTargetDate = mdatProjectTargetDate
        End Get
        Set(ByVal Value As Date)
            mdatProjectTargetDate = Value
        End Set
    End Property

    Property ProjectForecastDate() As Date
        Get
            ProjectForecastDate = mdatProjectForecastDate
        End Get
        Set(ByVal Value As Date)
            mdatProjectForecastDate = Value
        End Set
    End Property

    Property ProjectActualCompDate() As Date
        Get
            ProjectActualCompDate = mdatProjectActualCompDate
        End Get
        Set(ByVal Value As Date)
            mdatProjectActualCompDate = Value
        End Set
    End Property

    Property ProjectAnticipatedStartDate() As Date
        Get
            ProjectAnticipatedStartDate = mdatProjectAnticipatedStartDate
        End Get
        Set(ByVal Value As Date)
            mdatProjectAnticipatedStartDate = Value
        End Set
    End Property

    Property ProjectAnticipatedCompDate() As Date
        Get
            ProjectAnticipatedCompDate = mdatProjectAnticipatedCompDate
        End Get
        Set(ByVal Value As Date)
            mdatProjectAnticipatedCompDate = Value
        End Set
    End Property

    Property ProjectBudget() As Decimal
        Get
            ProjectBudget = mdecProjectBudget
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectBudget = Value
        End Set
    End Property

    Property ProjectBudgetCurrency() As Integer
        Get
            ProjectBudgetCurrency = mintProjectBudgetCurrency
        End Get
        Set(ByVal Value As Integer)
            mintProjectBudgetCurrency = Value
        End Set
    End Property

    Property ProjectParentProgCurrency() As Integer
        Get
            ProjectParentProgCurrency = mintProjectParentProgCurrency
        End Get
        Set(ByVal Value As Integer)
            mintProjectParentProgCurrency = Value
        End Set
    End Property

    Property ProjectCostToDate() As Decimal
        Get
            ProjectCostToDate = mdecProjectCostToDate
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectCostToDate = Value
        End Set
    End Property

    Property ProjectCostToDateOverride() As Boolean
        Get
            ProjectCostToDateOverride = mbProjectCostToDateOverride
        End Get
        Set(ByVal Value As Boolean)
            mbProjectCostToDateOverride = Value
        End Set
    End Property

    Property ProjectCostExpected() As Decimal
        Get
            ProjectCostExpected = mdecProjectCostExpected
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectCostExpected = Value
        End Set
    End Property

    Property ProjectCostActual() As Decimal
        Get
            ProjectCostActual = mdecProjectCostActual
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectCostActual = Value
        End Set
    End Property

    Property ProjectBenefitExpected() As Decimal
        Get
            ProjectBenefitExpected = mdecProjectBenefitExpected
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectBenefitExpected = Value
        End Set
    End Property

    Property ProjectBenefitActual() As Decimal
        Get
            ProjectBenefitActual = mdecProjectBenefitActual
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectBenefitActual = Value
        End Set
    End Property

    Property ProjectEffortInitial() As Decimal
        Get
            ProjectEffortInitial = mdecProjectEffortInitial
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectEffortInitial = Value
        End Set
    End Property

    Property ProjectEffortForecast() As Decimal
        Get
            ProjectEffortForecast = mdecProjectEffortForecast
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectEffortForecast = Value
        End Set
    End Property

    Property ProjectEffortToDate() As Decimal
        Get
            ProjectEffortToDate = mdecProjectEffortToDate
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectEffortToDate = Value
        End Set
    End Property

    Property ProjectEffortActual() As Decimal
        Get
            ProjectEffortActual = mdecProjectEffortActual
        End Get
        Set(ByVal Value As Decimal)
            mdecProjectEffortActual = Value
        End Set
    End Property

    Property ProjectBackground() As String
        Get
            ProjectBackground = mstrProjectBackground
        End Get
        Set(ByVal Value As String)
            mstrProjectBackground = Value
        End Set
    End Property

    Property ProjectNotes() As String
        Get
            ProjectNotes = mstrProjectNotes
        End Get
        Set(ByVal Value As String)
            mstrProjectNotes = Value
        End Set
    End Property

    Property ProjectAim() As String
        Get
            ProjectAim = mstrProjectAim
        End Get
        Set(ByVal Value As String)
            mstrProjectAim = Value
        End Set
    End Property

    Property ProjectDependencyNotes() As String
        Get
            ProjectDependencyNotes = mstrProjectDependencyNotes
        End Get
        Set(ByVal Value As String)
            mstrProjectDependencyNotes = Value
        End Set
    End Property

    Property ProjectPlan() As Boolean
        Get
            ProjectPlan = mbProjectPlan
        End Get
        Set(ByVal Value As Boolean)
            mbProjectPlan = Value
        End Set
    End Property

    Property ProjectPlanFile() As String
        Get
            ProjectPlanFile = mstrProjectPlanFile
        End Get
        Set(ByVal Value As String)
            mstrProjectPlanFile = Value
        End Set
    End Property

    Property ProjectEssential() As Boolean
        Get
            ProjectEssential = mbProjectEssential
        End Get
        Set(ByVal Value As Boolean)
            mbProjectEssential = Value
        End Set
    End Property

    Property ProjectOverallRAG() As String
        Get
            ProjectOverallRAG = mstrProjectOverallRAG
        End Get
        Set(ByVal Value As String)
            mstrProjectOverallRAG = Value
        End Set
    End Property

    Property ProjectTimescaleRAG() As String
        Get
            ProjectTimescaleRAG = mstrProjectTimescaleRAG
        End Get
        Set(ByVal Value As String)
            mstrProjectTimescaleRAG = Value
        End Set
    End Property

    Property ProjectBudgetRAG() As String
        Get
            ProjectBudgetRAG = mstrProjectBudgetRAG
        End Get
        Set(ByVal Value As String)
            mstrProjectBudgetRAG = Value
        End Set
    End Property

    Property ProjectQualityRAG() As String
        Get
            ProjectQualityRAG = mstrProjectQualityRAG
        End Get
        Set(ByVal Value As String)
            mstrProjectQualityRAG = Value
        End Set
    End Property

    Property ProjectPriorityFactor() As String
        Get
            ProjectPriorityFactor = mstrProjectPriorityFactor
        End Get
        Set(ByVal Value As String)
            mstrProjectPriorityFactor = Value
        End Set
    End Property

    Property ProjectRiskFactor() As Integer
        Get
            ProjectRiskFactor = mintProjectRiskFactor
        End Get
        Set(ByVal Value As Integer)
            mintProjectRiskFactor = Value
        End Set
    End Property

    Property ProjectImportanceFactor() As Integer
        Get
            ProjectImportanceFactor = mintProjectImportanceFactor
        End Get
        Set(ByVal Value As Integer)
            mintProjectImportanceFactor = Value
        End Set
    End Property

    Property ProjectTechnicalFactor() As Integer
        Get
            ProjectTechnicalFactor = mintProjectTechnicalFactor
        End Get
        Set(ByVal Value As Integer)
            mintProjectTechnicalFactor = Value
        End Set
    End Property

    ''' <summary>
    ''' Update relies on this stamp. A fresh instance holds the Date default here, so unless
    ''' Retrieve has run or this is set, any stored modified date on an existing row counts as later
    ''' and the save is refused.
    ''' </summary>
    Property RecordRetrievedDate() As Date
        Get
            RecordRetrievedDate = mdatRecordRetrievedDate
        End Get
        Set(ByVal Value As Date)
            mdatRecordRetrievedDate = Value
        End Set
    End Property

    Property ProjectModifiedDate() As Date
        Get
            ProjectModifiedDate = mdatProjectModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatProjectModifiedDate = Value
        End Set
    End Property

    Property ProjectModifiedBy() As Integer
        Get
            ProjectModifiedBy = mintProjectModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintProjectModifiedBy = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads project intRefNumber into the fields and returns True. It returns False when no row
    ''' matches, leaving the fields as they were. On a runtime error it also returns False after
    ''' ExceptionHandler runs, and fields assigned before the failing step already hold the new
    ''' values.
    ''' </summary>
    Public Function Retrieve(ByVal intRefNumber As Integer, Optional ByVal bRetrieveChildren As Boolean = False) As Boolean

        'Purpose : Outputs all important values from database to Project class as private parameter
        '          variables
        'Inputs  : ByVal intRefNumber as Integer
        'Output  : Boolean value
        'Notes   : Date fields are converted to strings prior to output to avoid being output as
        '           US-style dates

        On Error GoTo PROC_ERR

        Dim dstProject As New DataSet
        Dim datRow As DataRow
        Dim strSQL As String

        'Initialise as false

        Retrieve = False

        'get the current server date and time to timestamp this retrieval
        RetrieveCurrentServerDateTime()

        'SQL String to fill record
        strSQL = "SELECT p.*, pg.prgProgrammeName,pg.prgProgBudgetCurrency, o.orgOrganisationName" & " FROM (prjProject p LEFT OUTER JOIN prgProgramme pg ON p.prjProjectParentProgID = pg.prgProgrammeId) " & " LEFT OUTER JOIN orgOrganisation o ON p.prjProjectParentOrgID = o.orgOrganisationID" & " WHERE p.prjProjectId = " & intRefNumber

        'Get relevant values and assign to module vars
        RetrieveDataSet(dstProject, strSQL, "prjProject")
        ' The left outer joins keep the project row even when no programme or organisation
        ' matches; their columns then come back as DBNull and become empty names and a 0 currency
        ' below. A missing id gives a table with no rows, so the function returns False.
        If dstProject.Tables.Count > 0 Then
            If dstProject.Tables("prjProject").Rows.Count > 0 Then
                ' Only the first row is read; the query filters on the project key.
                datRow = dstProject.Tables("prjProject").Rows(0)

                ' Assigned without an explicit conversion; Option Strict Off lets the Object
                ' column value convert to Integer implicitly.
                mintProjectId = datRow("prjProjectId")
                mstrProjectName = datRow("prjProjectName").ToString
                mstrProjectCode = datRow("prjProjectCode").ToString
                ' A flag is True only when the column's text is exactly 1. DBNull gives an empty
                ' string and so False, and any other text also gives False.
                mbProjectDisabled = IIf(datRow("prjProjectDisabled").ToString = "1", True, False)
                mbProjectInitiative = IIf(datRow("prjProjectInitiative").ToString = "1", True, False)
                ' Numeric columns go through their text: DBNull.ToString is an empty string,
                ' IsNumeric of that is False, and the field becomes 0. For example, a project with
                ' no programme loads ParentProgID as 0.
                mintProjectParentProgID = CInt(IIf(IsNumeric(datRow("prjProjectParentProgID").ToString), datRow("prjProjectParentProgID").ToString, 0))
                mintProjectParentOrgID = CInt(IIf(IsNumeric(datRow("prjProjectParentOrgID").ToString), datRow("prjProjectParentOrgID").ToString, 0))
                ' Empty string when the join found no programme, because DBNull.ToString returns
                ' an empty string.
                mstrProjectParentProgName = datRow("prgProgrammeName").ToString
                mstrProjectParentOrgName = datRow("orgOrganisationName").ToString
                mbProjectSubProject = IIf(datRow("prjProjectSubProject").ToString = "1", True, False)
                mintProjectParentProjectID = CInt(IIf(IsNumeric(datRow("prjProjectParentProjectID").ToString), datRow("prjProjectParentProjectID").ToString, 0))
                mintProjectStatus = CInt(IIf(IsNumeric(datRow("prjProjectStatus").ToString), datRow("prjProjectStatus").ToString, 0))
                mdecProjectPercentComplete = CDec(IIf(IsNumeric(datRow("prjProjectPercentComplete").ToString), datRow("prjProjectPercentComplete").ToString, 0))
                mintProjectManager = CInt(IIf(IsNumeric(datRow("prjProjectManager").ToString), datRow("prjProjectManager").ToString, 0))
                mintProjectDirector = CInt(IIf(IsNumeric(datRow("prjProjectDirector").ToString), datRow("prjProjectDirector").ToString, 0))
                mintProjectFunding = CInt(IIf(IsNumeric(datRow("prjProjectFunding").ToString), datRow("prjProjectFunding").ToString, 0))
                mstrProjectFundingDetails = datRow("prjProjectFundingDetails").ToString
                mintProjectPhase = CInt(IIf(IsNumeric(datRow("prjProjectPhase").ToString), datRow("prjProjectPhase").ToString, 0))
                ' A value that IsDate accepts is parsed from its text by CDate under the current
                ' culture. Otherwise CDate(Nothing) gives the Date default, which Update later
                ' writes back as DBNull.
                mdatProjectStartDate = CDate(IIf(IsDate(datRow("prjProjectStartDate").ToString), datRow("prjProjectStartDate").ToString, Nothing))
                mdatProjectTargetDate = CDate(IIf(IsDate(datRow("prjProjectTargetDate").ToString), datRow("prjProjectTargetDate").ToString, Nothing))
                mdatProjectForecastDate = CDate(IIf(IsDate(datRow("prjProjectForecastDate").ToString), datRow("prjProjectForecastDate").ToString, Nothing))
                mdatProjectActualCompDate = CDate(IIf(IsDate(datRow("prjProjectActualCompDate").ToString), datRow("prjProjectActualCompDate").ToString, Nothing))
                mdatProjectAnticipatedStartDate = CDate(IIf(IsDate(datRow("prjProjectAnticipatedStartDate").ToString), datRow("prjProjectAnticipatedStartDate").ToString, Nothing))
                mdatProjectAnticipatedCompDate = CDate(IIf(IsDate(datRow("prjProjectAnticipatedCompDate").ToString), datRow("prjProjectAnticipatedCompDate").ToString, Nothing))

                ' Money and effort columns test DBNull on the raw value instead of IsNumeric on
                ' text. A null becomes 0; any other value is parsed from its text with CDec, for
                ' example 1500.50 becomes 1500.5D.
                mdecProjectBudget = CDec(IIf(IsDBNull(datRow("prjProjectBudget")), 0, datRow("prjProjectBudget").ToString))
                ' These two test IsNumeric on the raw value. DBNull is not numeric, so a project
                ' with no programme gets a parent programme currency of 0.
                mintProjectBudgetCurrency = CInt(IIf(IsNumeric(datRow("prjProjectBudgetCurrency")), datRow("prjProjectBudgetCurrency").ToString, 0))
                mintProjectParentProgCurrency = CInt(IIf(IsNumeric(datRow("prgProgBudgetCurrency")), datRow("prgProgBudgetCurrency").ToString, 0))
                mdecProjectCostToDate = CDec(IIf(IsDBNull(datRow("prjProjectCostToDate")), 0, datRow("prjProjectCostToDate").ToString))
                mbProjectCostToDateOverride = IIf(datRow("prjProjectCostToDateOverride").ToString = "1", True, False)
                mdecProjectCostExpected = CDec(IIf(IsDBNull(datRow("prjProjectCostExpected")), 0, datRow("prjProjectCostExpected").ToString))
                mdecProjectCostActual = CDec(IIf(IsDBNull(datRow("prjProjectCostActual")), 0, datRow("prjProjectCostActual").ToString))
                mdecProjectBenefitExpected = CDec(IIf(IsDBNull(datRow("prjProjectBenefitExpected")), 0, datRow("prjProjectBenefitExpected").ToString))
                mdecProjectBenefitActual = CDec(IIf(IsDBNull(datRow("prjProjectBenefitActual")), 0, datRow("prjProjectBenefitActual").ToString))
                mdecProjectEffortInitial = CDec(IIf(IsDBNull(datRow("prjProjectEffortInitial")), 0, datRow("prjProjectEffortInitial").ToString))
                mdecProjectEffortForecast = CDec(IIf(IsDBNull(datRow("prjProjectEffortForecast")), 0, datRow("prjProjectEffortForecast").ToString))
                mdecProjectEffortToDate = CDec(IIf(IsDBNull(datRow("prjProjectEffortToDate")), 0, datRow("prjProjectEffortToDate").ToString))
                mdecProjectEffortActual = CDec(IIf(IsDBNull(datRow("prjProjectEffortActual")), 0, datRow("prjProjectEffortActual").ToString))

                ' Trim removes the single space Update stores for empty text on Access, so these
                ' fields read back as empty strings. For example, a stored " " loads as "".
                mstrProjectBackground = Trim(datRow("prjProjectBackground").ToString)
                mstrProjectNotes = Trim(datRow("prjProjectNotes").ToString)
                mstrProjectAim = Trim(datRow("prjProjectAim").ToString)
                mstrProjectDependencyNotes = Trim(datRow("prjProjectDependencyNotes").ToString)
                mbProjectPlan = IIf(datRow("prjProjectPlan").ToString = "1", True, False)
                mstrProjectPlanFile = datRow("prjProjectPlanFile").ToString
                mstrProjectOverallRAG = datRow("prjProjectOverallRAG").ToString
                mstrProjectTimescaleRAG = datRow("prjProjectTimescaleRAG").ToString
                mstrProjectBudgetRAG = datRow("prjProjectBudgetRAG").ToString
                mstrProjectQualityRAG = datRow("prjProjectQualityRAG").ToString
                mstrProjectPriorityFactor = datRow("prjProjectPriorityFactor").ToString
                mbProjectEssential = IIf(datRow("prjProjectEssential").ToString = "1", True, False)
                mintProjectTechnicalFactor = CInt(IIf(IsNumeric(datRow("prjProjectTechnicalFactor").ToString), datRow("prjProjectTechnicalFactor").ToString, 0))
                mintProjectImportanceFactor = CInt(IIf(IsNumeric(datRow("prjProjectImportanceFactor").ToString), datRow("prjProjectImportanceFactor").ToString, 0))
                mintProjectRiskFactor = CInt(IIf(IsNumeric(datRow("prjProjectRiskFactor").ToString), datRow("prjProjectRiskFactor").ToString, 0))
                'get the current server date and time to timestamp this retrieval
                mdatRecordRetrievedDate = SETTINGS.ServerDateTime
                ' Kept only for display; the conflict check in Update reads the stored modified
                ' date again from the row at save time.
                mdatProjectModifiedDate = CDate(IIf(IsDate(datRow("prjProjectModifiedDate").ToString), datRow("prjProjectModifiedDate").ToString, Nothing))
                mintProjectModifiedBy = CInt(IIf(IsNumeric(datRow("prjProjectModifiedBy").ToString), datRow("prjProjectModifiedBy").ToString, 0))

                datRow = Nothing

                ' True is set only after every field has been assigned, so a failure partway
                ' through never returns True.
                Retrieve = True
            End If
        End If

        dstProject.Dispose()
        dstProject = Nothing

        ' Keeps the normal path from falling into the error block below.
        Exit Function

' Any runtime error in the function lands here. ExceptionHandler is called and the function
' returns False instead of raising to the caller.
PROC_ERR:
        Retrieve = False
        ExceptionHandler()

    End Function

    ''' <summary>
    ''' Writes the fields to row intRefNumber, or to a new row when bNewItem is True, and returns
    ''' True on success. It returns False when intRefNumber is 0 for an existing-row save, when the
    ''' row was saved elsewhere after this object's stamp, or on an error. Each provider branch
    ''' pairs a data adapter with a command builder, so the INSERT or UPDATE it sends is generated
    ''' from the SELECT.
    ''' </summary>
    Public Function Update(ByVal intRefNumber As Integer, Optional ByVal bNewItem As Boolean = False) As Boolean

        'Purpose : Inserts all important values from database to Project class as db entries
        '         Either updates an existing project or creates a new one

        'Inputs  : Necessary paramaters
        'Output  : Boolean return code
        'Notes   :

        Dim cnAccess As OleDb.OleDbConnection
        Dim cnSQL As SqlClient.SqlConnection
        Dim dtaAccess As OleDb.OleDbDataAdapter
        Dim dtaSQL As SqlClient.SqlDataAdapter
        Dim cmbAccess As OleDb.OleDbCommandBuilder
        Dim cmbSQL As SqlClient.SqlCommandBuilder
        Dim dstProject As DataSet
        Dim datNewRow As DataRow
        Dim strSQL As String

        On Error GoTo PROC_ERR

        ' Starts at the Date default, the earliest possible date, so a row with no stored modified
        ' date, including a brand-new row, never triggers the conflict check below.
        Dim vntLastModifiedDate As Date = CDate(Nothing)

        'Initialise as false
        Update = False

        'get the current server date and time to timestamp these update
        RetrieveCurrentServerDateTime()

        ' Id 0 is accepted only together with bNewItem, as Add passes it; otherwise the function
        ' leaves with False and writes no audit entry.
        If intRefNumber = 0 And Not (bNewItem) Then
            Exit Function 'we mustn't update the base table entry for lookup codes
        End If

        ' For a new item, the WHERE 1=0 query returns no rows but still gives the table's columns,
        ' which NewRow needs and from which the command builder makes its INSERT.
        If bNewItem Then
            'create a new project - start with an empty recordset
            strSQL = "SELECT * FROM prjProject WHERE 1=0"
        Else
            ' Loads the existing row by key; SELECT * includes the key column, which the command
            ' builder uses to target the UPDATE.
            strSQL = "SELECT * FROM prjProject p WHERE p.prjProjectId = " & intRefNumber
        End If

        dstProject = New DataSet

        ' Only the chosen provider's objects are created and the other set stays Nothing; the
        ' later branches test IsAccessDb again, so they always use the same set.
        If SETTINGS.IsAccessDb Then
            cnAccess = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
            dtaAccess = New OleDb.OleDbDataAdapter(strSQL, cnAccess)
            cmbAccess = New OleDb.OleDbCommandBuilder(dtaAccess)
            ' Fill opens the closed connection itself and closes it again afterwards.
            dtaAccess.Fill(dstProject, "prjProject")
        Else
            cnSQL = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
            dtaSQL = New SqlClient.SqlDataAdapter(strSQL, cnSQL)
            cmbSQL = New SqlClient.SqlCommandBuilder(dtaSQL)
            dtaSQL.Fill(dstProject, "prjProject")
        End If

        If dstProject.Tables.Count > 0 Then
            If bNewItem Then
                ' The blank row is added before the row count check, so the same assignment code
                ' below serves both inserts and updates.
                datNewRow = dstProject.Tables("prjProject").NewRow
                dstProject.Tables("prjProject").Rows.Add(datNewRow)
            End If

            ' No row means no project has that id. Nothing is written and Update stays False.
            If dstProject.Tables("prjProject").Rows.Count > 0 Then
                datNewRow = dstProject.Tables("prjProject").Rows(0)

                ' IsDate keeps a DBNull modified date from reaching the Date variable.
                If IsDate(datNewRow("prjProjectModifiedDate")) Then
                    vntLastModifiedDate = datNewRow("prjProjectModifiedDate")
                End If

                ' Conflict check. For example, if this object retrieved at 10:00 and someone else
                ' saved at 10:05, the stored 10:05 is later, so the user is told and nothing is
                ' written. This early exit also skips the audit entry.
                If vntLastModifiedDate > mdatRecordRetrievedDate Then
                    'Record has been modified by another user
                    MsgBox("Current record has been modified by another user. Please re-apply changes then re-save record.", MsgBoxStyle.Critical, SETTINGS.MsgCaption)
                    Exit Function
                End If

                ' The key column is not assigned here. An existing row keeps its id, and for a new
                ' row the key is read back after the save.
                datNewRow("prjProjectName") = mstrProjectName
                datNewRow("prjProjectCode") = mstrProjectCode
                datNewRow("prjProjectDisabled") = mbProjectDisabled
                datNewRow("prjProjectInitiative") = mbProjectInitiative
                datNewRow("prjProjectParentProgID") = mintProjectParentProgID
                datNewRow("prjProjectParentOrgID") = mintProjectParentOrgID
                datNewRow("prjProjectParentProjectID") = mintProjectParentProjectID
                datNewRow("prjProjectSubProject") = mbProjectSubProject
                datNewRow("prjProjectStatus") = mintProjectStatus
                datNewRow("prjProjectPercentComplete") = mdecProjectPercentComplete
                datNewRow("prjProjectManager") = mintProjectManager
                datNewRow("prjProjectDirector") = mintProjectDirector
                datNewRow("prjProjectFunding") = mintProjectFunding
                datNewRow("prjProjectFundingDetails") = mstrProjectFundingDetails
                datNewRow("prjProjectPhase") = mintProjectPhase
                ' A date still at its default is written as DBNull, the reverse of the conversion
                ' Retrieve makes.
                datNewRow("prjProjectStartDate") = IIf(mdatProjectStartDate = Nothing, DBNull.Value, mdatProjectStartDate)
                datNewRow("prjProjectTargetDate") = IIf(mdatProjectTargetDate = Nothing, DBNull.Value, mdatProjectTargetDate)
                datNewRow("prjProjectForecastDate") = IIf(mdatProjectForecastDate = Nothing, DBNull.Value, mdatProjectForecastDate)
                datNewRow("prjProjectActualCompDate") = IIf(mdatProjectActualCompDate = Nothing, DBNull.Value, mdatProjectActualCompDate)
                datNewRow("prjProjectAnticipatedStartDate") = IIf(mdatProjectAnticipatedStartDate = Nothing, DBNull.Value, mdatProjectAnticipatedStartDate)
                datNewRow("prjProjectAnticipatedCompDate") = IIf(mdatProjectAnticipatedCompDate = Nothing, DBNull.Value, mdatProjectAnticipatedCompDate)
                datNewRow("prjProjectBudget") = mdecProjectBudget
                datNewRow("prjProjectBudgetCurrency") = mintProjectBudgetCurrency
                datNewRow("prjProjectCostToDate") = mdecProjectCostToDate
                datNewRow("prjProjectCostToDateOverride") = mbProjectCostToDateOverride
                datNewRow("prjProjectCostExpected") = mdecProjectCostExpected
                datNewRow("prjProjectCostActual") = mdecProjectCostActual
                datNewRow("prjProjectBenefitExpected") = mdecProjectBenefitExpected
                datNewRow("prjProjectBenefitActual") = mdecProjectBenefitActual
                datNewRow("prjProjectEffortInitial") = mdecProjectEffortInitial
                datNewRow("prjProjectEffortForecast") = mdecProjectEffortForecast
                datNewRow("prjProjectEffortToDate") = mdecProjectEffortToDate
                datNewRow("prjProjectEffortActual") = mdecProjectEffortActual

                ' On Access only, these three text fields are replaced by one space when empty.
                ' This also changes the object's own fields, which Retrieve later trims back to
                ' empty. DependencyNotes is not padded.
                If SETTINGS.IsAccessDb Then
                    If mstrProjectBackground = "" Then mstrProjectBackground = Space(1)
                    If mstrProjectNotes = "" Then mstrProjectNotes = Space(1)
                    If mstrProjectAim = "" Then mstrProjectAim = Space(1)
                End If
                datNewRow("prjProjectBackground") = mstrProjectBackground
                datNewRow("prjProjectNotes") = mstrProjectNotes
                datNewRow("prjProjectAim") = mstrProjectAim
                datNewRow("prjProjectPlan") = mbProjectPlan
                datNewRow("prjProjectDependencyNotes") = mstrProjectDependencyNotes
                datNewRow("prjProjectPlanFile") = mstrProjectPlanFile
                datNewRow("prjProjectEssential") = mbProjectEssential
                datNewRow("prjProjectOverallRAG") = mstrProjectOverallRAG
                datNewRow("prjProjectTimescaleRAG") = mstrProjectTimescaleRAG
                datNewRow("prjProjectBudgetRAG") = mstrProjectBudgetRAG
                datNewRow("prjProjectQualityRAG") = mstrProjectQualityRAG
                datNewRow("prjProjectPriorityFactor") = mstrProjectPriorityFactor
                datNewRow("prjProjectTechnicalFactor") = mintProjectTechnicalFactor
                datNewRow("prjProjectRiskFactor") = mintProjectRiskFactor
                datNewRow("prjProjectImportanceFactor") = mintProjectImportanceFactor
                ' Stamped with the server time fetched at the start of this call. The next
                ' conflict check on this row compares against this value.
                datNewRow("prjProjectModifiedDate") = SETTINGS.ServerDateTime
                datNewRow("prjProjectModifiedBy") = mintProjectModifiedBy
                datNewRow = Nothing

                ' For inserts, a RowUpdated handler is attached before the adapter saves; the new
                ' key is then read from the saved row after the save.
                If SETTINGS.IsAccessDb Then
                    If bNewItem Then
                        AddHandler dtaAccess.RowUpdated, AddressOf OnRowUpdatedOleDBMainKey
                    End If
                    ' Sends the generated statement; an error here jumps to PROC_ERR and the
                    ' function returns False.
                    dtaAccess.Update(dstProject, "prjProject")
                    cnAccess.Close()
                    dtaAccess.Dispose()
                    dtaAccess = Nothing
                Else
                    If bNewItem Then
                        AddHandler dtaSQL.RowUpdated, AddressOf OnRowUpdatedSQLMainKey
                    End If
                    dtaSQL.Update(dstProject, "prjProject")
                    cnSQL.Close()
                    dtaSQL.Dispose()
                    dtaSQL = Nothing
                End If

                If bNewItem Then
                    ' Copies the new key into the object and into intRefNumber, so the audit entry
                    ' below refers to the new project instead of id 0.
                    mintProjectId = dstProject.Tables(0).Rows(0).Item("prjProjectId")
                    intRefNumber = mintProjectId
                End If
                Update = True
                ' The row now holds this save's stamp, so a later Update of this object is not
                ' taken for another user's change.
                mdatRecordRetrievedDate = SETTINGS.ServerDateTime

            End If
        End If

        dstProject.Dispose()
        dstProject = Nothing

        Dim strOption As String
        Dim strActionType As String
        ' Chooses between the add and update wording for the audit entry.
        strOption = IIf(bNewItem, "New project / initiative created", "Main project details updaded")
        ' Action code A for an add and U for an update. The audit call that follows logs it with
        ' server time and ProjectModifiedBy. Any earlier Exit Function skips that call.
        strActionType = IIf(bNewItem, "A", "U")

        'update audit trail
        UpdateAuditTrail("PRJ", intRefNumber, 0, 0, "prjProject", strActionType, strOption, SETTINGS.ServerDateTime, mintProjectModifiedBy)

        Exit Function

' Any runtime error, including a failed database save, lands here. Update returns False after
' ExceptionHandler runs, and no audit entry is written.
PROC_ERR:
        Update = False
        ExceptionHandler()


    End Function

    ''' <summary>
    ''' Inserts the current fields as a new project; on success ProjectId holds the new key. Id 0 is
    ''' passed because Update accepts 0 only when bNewItem is set.
    ''' </summary>
    Public Function Add() As Boolean

        Add = Update(0, True)

    End Function

    ''' <summary>
    ''' Deletes project intProjId and its meeting records inside one transaction on the selected
    ''' database, then logs the deletion for intUser. Id 0 does nothing, not even an audit entry.
    ''' Unlike Update, it uses none of the loaded fields and lets errors reach the caller instead of
    ''' returning a result.
    ''' </summary>
    Public Sub Remove(intProjId As Integer, intUser As Integer)
        ' Purpose : This procedure deletes project and all records related to project
        If intProjId = 0 Then
            ' do not attempt to delete the system record (0)
        Else
            Dim strSQL As String
            ' Declared as Nothing before Try, so Catch and Finally can test them whichever step
            ' failed.
            Dim cnAccess As OleDb.OleDbConnection = Nothing
            Dim trAccess As OleDb.OleDbTransaction = Nothing
            Dim cnSQL As SqlClient.SqlConnection = Nothing
            Dim trSQL As SqlClient.SqlTransaction = Nothing
            Try
                ' Access and SQL Server need different DELETE-with-join syntax, so the same seven
                ' deletes appear twice. Access uses delete table.* with nested, parenthesised
                ' joins; SQL Server uses delete table from with chained joins.
                If SETTINGS.IsAccessDb Then
                    cnAccess = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
                    cnAccess.Open()
                    ' Every command is enlisted in this transaction, so either all seven deletes
                    ' take effect at Commit or none do.
                    trAccess = cnAccess.BeginTransaction
                    Dim cmdAccess As OleDb.OleDbCommand = New OleDb.OleDbCommand()
                    cmdAccess.Connection = cnAccess
                    cmdAccess.Transaction = trAccess
                    cmdAccess.CommandType = CommandType.Text

                    ' delete all meeting action updates for this project
                    strSQL = "delete mtgMeetingActionUpdate.* from mtgMeetingActionUpdate " & _
                            "inner join (mtgMeetingAction inner join mtgMeetingSequence on mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                            "on mtgMeetingAction.mtgActionId = mtgMeetingActionUpdate.mtgActionId " & _
                            "where (mtgMeetingSequence.mtgMeetingLevel = 'PRJ' or mtgMeetingSequence.mtgMeetingLevel = 'SPJ') " & _
                            "and mtgMeetingSequence.mtgMeetingLevelId = " & intProjId.ToString

                    ' Children go first. Action updates and attendees are found by joining through
                    ' actions and minutes, and those through sequences, so deleting a parent first
                    ' would leave its children unreachable by these joins.
                    cmdAccess.CommandText = strSQL
                    cmdAccess.ExecuteNonQuery()

                    ' delete all meeting actions for this project
                    strSQL = "delete mtgMeetingAction.* from mtgMeetingAction " & _
                             "inner join mtgMeetingSequence on mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId " & _
                             "where (mtgMeetingSequence.mtgMeetingLevel = 'PRJ' or mtgMeetingSequence.mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingSequence.mtgMeetingLevelId = " & intProjId.ToString

                    ' Meeting rows belong to the project through mtgMeetingSequence: level PRJ or
                    ' SPJ with level id equal to intProjId, for example level SPJ with level id 42
                    ' for project 42.
                    cmdAccess.CommandText = strSQL
                    cmdAccess.ExecuteNonQuery()

                    ' delete all meeting attendees for this project
                    strSQL = "delete mtgMeetingAttendee.* from mtgMeetingAttendee " & _
                             "inner join (mtgMeetingMinutes inner join mtgMeetingSequence on mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                             "on mtgMeetingMinutes.mtgMeetingId = mtgMeetingAttendee.mtgMeetingId " & _
                             "where (mtgMeetingSequence.mtgMeetingLevel = 'PRJ' or mtgMeetingSequence.mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingSequence.mtgMeetingLevelId = " & intProjId.ToString

                    ' Attendees are removed while the minutes their join depends on still exist.
                    cmdAccess.CommandText = strSQL
                    cmdAccess.ExecuteNonQuery()

                    ' delete all meeting minutes for this project
                    strSQL = "delete mtgMeetingMinutes.* from mtgMeetingMinutes " & _
                             "inner join mtgMeetingSequence on mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId " & _
                             "where (mtgMeetingSequence.mtgMeetingLevel = 'PRJ' or mtgMeetingSequence.mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingSequence.mtgMeetingLevelId = " & intProjId.ToString

                    ' Minutes and documents hang directly off sequences, so they can go once their
                    ' own children are gone.
                    cmdAccess.CommandText = strSQL
                    cmdAccess.ExecuteNonQuery()

                    ' delete all meeting documents for this project
                    strSQL = "delete mtgMeetingDocument.* from mtgMeetingDocument " & _
                             "inner join mtgMeetingSequence on mtgMeetingDocument.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId " & _
                             "where (mtgMeetingSequence.mtgMeetingLevel = 'PRJ' or mtgMeetingSequence.mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingSequence.mtgMeetingLevelId = " & intProjId.ToString

                    cmdAccess.CommandText = strSQL
                    cmdAccess.ExecuteNonQuery()

                    ' delete all meeting sequences for this project
                    strSQL = "delete mtgMeetingSequence.* from mtgMeetingSequence " & _
                             "where (mtgMeetingSequence.mtgMeetingLevel = 'PRJ' or mtgMeetingSequence.mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingSequence.mtgMeetingLevelId = " & intProjId.ToString

                    ' Sequences are deleted last among the meeting rows, because every earlier
                    ' join passes through them.
                    cmdAccess.CommandText = strSQL
                    cmdAccess.ExecuteNonQuery()

                    ' delete project
                    strSQL = "delete prjProject.* from prjProject " & _
                             "where prjProject.prjProjectId = " & intProjId.ToString

                    cmdAccess.CommandText = strSQL
                    ' The project row itself goes after all of its meeting rows.
                    cmdAccess.ExecuteNonQuery()

                    ' Reached only after all seven statements succeed; an exception in any of them
                    ' skips the Commit.
                    trAccess.Commit()

                Else
                    cnSQL = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
                    cnSQL.Open()
                    trSQL = cnSQL.BeginTransaction
                    Dim cmdSQL As SqlClient.SqlCommand = New SqlClient.SqlCommand()
                    cmdSQL.Connection = cnSQL
                    cmdSQL.Transaction = trSQL
                    cmdSQL.CommandType = CommandType.Text

                    ' delete all meeting action updates for this project
                    strSQL = "delete mtgMeetingActionUpdate from mtgMeetingActionUpdate " & _
                            "inner join mtgMeetingAction on (mtgMeetingAction.mtgActionId = mtgMeetingActionUpdate.mtgActionId) " & _
                            "inner join mtgMeetingSequence on (mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                            "where (mtgMeetingLevel = 'PRJ' or mtgMeetingLevel = 'SPJ') " & _
                            "and mtgMeetingLevelId = " & intProjId.ToString

                    ' The SQL Server branch runs the same seven deletes in the same order as the
                    ' Access branch.
                    cmdSQL.CommandText = strSQL
                    cmdSQL.ExecuteNonQuery()

                    ' delete all meeting actions for this project
                    strSQL = "delete mtgMeetingAction from mtgMeetingAction " & _
                             "inner join mtgMeetingSequence on (mtgMeetingAction.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                             "where (mtgMeetingLevel = 'PRJ' or mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingLevelId = " & intProjId.ToString

                    cmdSQL.CommandText = strSQL
                    cmdSQL.ExecuteNonQuery()

                    ' delete all meeting attendees for this project
                    strSQL = "delete mtgMeetingAttendee from mtgMeetingAttendee " & _
                             "inner join mtgMeetingMinutes on (mtgMeetingMinutes.mtgMeetingId = mtgMeetingAttendee.mtgMeetingId) " & _
                             "inner join mtgMeetingSequence on (mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                             "where (mtgMeetingLevel = 'PRJ' or mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingLevelId = " & intProjId.ToString


                    cmdSQL.CommandText = strSQL
                    cmdSQL.ExecuteNonQuery()

                    ' delete all meeting minutes for this project
                    strSQL = "delete mtgMeetingMinutes from mtgMeetingMinutes " & _
                             "inner join mtgMeetingSequence on (mtgMeetingMinutes.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                             "where (mtgMeetingLevel = 'PRJ' or mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingLevelId = " & intProjId.ToString


                    cmdSQL.CommandText = strSQL
                    cmdSQL.ExecuteNonQuery()

                    ' delete all meeting documents for this project
                    strSQL = "delete mtgMeetingDocument from mtgMeetingDocument " & _
                             "inner join mtgMeetingSequence on (mtgMeetingDocument.mtgMeetingSequenceId = mtgMeetingSequence.mtgMeetingSequenceId) " & _
                             "where (mtgMeetingLevel = 'PRJ' or mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingLevelId = " & intProjId.ToString


                    cmdSQL.CommandText = strSQL
                    cmdSQL.ExecuteNonQuery()

                    ' delete all meeting sequences for this project
                    strSQL = "delete mtgMeetingSequence from mtgMeetingSequence " & _
                             "where (mtgMeetingLevel = 'PRJ' or mtgMeetingLevel = 'SPJ') " & _
                             "and mtgMeetingLevelId = " & intProjId.ToString


                    cmdSQL.CommandText = strSQL
                    cmdSQL.ExecuteNonQuery()

                    ' delete project
                    strSQL = "delete prjProject from prjProject " & _
                             "where prjProjectId = " & intProjId.ToString

                    cmdSQL.CommandText = strSQL
                    cmdSQL.ExecuteNonQuery()

                    trSQL.Commit()

                End If
            Catch ex As Exception
                ' Rolls back the transaction of the database in use. If the failure came before
                ' BeginTransaction, the transaction is still Nothing and there is nothing to undo.
                If SETTINGS.IsAccessDb Then
                    If trAccess IsNot Nothing Then trAccess.Rollback()
                Else
                    If trSQL IsNot Nothing Then trSQL.Rollback()
                End If
                ' Throw with no argument rethrows the original exception with its stack trace, so
                ' the caller sees the failure and the audit entry below is skipped.
                Throw
            Finally
                ' Closes the connection whether the deletes committed or rolled back.
                If SETTINGS.IsAccessDb Then
                    If cnAccess.State = ConnectionState.Open Then
                        cnAccess.Close()
                    End If
                Else
                    If cnSQL.State = ConnectionState.Open Then
                        cnSQL.Close()
                    End If
                End If

            End Try
            ' Logged with the local clock rather than the server time Update uses, and with the
            ' user id the caller passed, not ProjectModifiedBy.
            UpdateAuditTrail("PRJ", intProjId, 0, 0, "prjProject", "D", "Project deleted.", Date.Now, intUser)
        End If

    End Sub

End Class
