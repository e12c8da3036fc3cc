Option Strict Off
Option Explicit On

Imports CalreTia

''' <summary>
''' Holds the application-wide state that other code reads and sets directly. This covers which
''' module and selection type are active, the current programme, project and organisation level, and
''' database location and connection settings. It also covers regional number formats, licence
''' status and user counts, and the signed-in user's details. Every member is a public module field,
''' so an assignment anywhere is seen at once by every other caller, and the defaults written here
''' apply until something assigns them.
''' </summary>
Module Velvidex

	' Description: Global definitions.
	'---------------------------------------------------------------------

	Public Const mstrMessageCaption As String = "WelleRio"
	''' <summary>
	''' Each member has an explicit value, so code that handles these as integers depends on the
	''' numbers rather than the order; keep them when adding members.
	''' </summary>
	Public Enum VelvidexModule
		MSP = 0
		Portfolio = 1
		ManagementReporting = 2
		ChangeControl = 3
		WelleRio = 4
	End Enum

	''' <summary>
	''' None (7) is the value aSelectionType starts with.
	''' </summary>
	Public Enum SelectionType
		Programme = 0
		Project = 1
		Initiative = 2
		Objective = 3
		Organisation = 4
		SubProgramme = 5
		SubProject = 6
		None = 7
	End Enum
    
    Public Enum UpdateAction
        Delete = 0
        Update = 1
        Add = 2
    End Enum
    
    ''' <summary>
    ''' The single member carries the explicit value 19 rather than starting from 0.
    ''' </summary>
    Public Enum TaskType
        MeetingAction = 19
    End Enum

    ''' <summary>FormatDate types: DisplayDate dd/MM/yyyy (M/d/yyyy in en-US), DatabaseDate yyyy/MM/dd.</summary>
    Public Enum FormatDateType
        DisplayDate = 0
        DatabaseDate = 7
    End Enum

    ''' <summary>
    ''' The values are not in severity order (Amber is 0, Green 1, Red 2), so compare members by
    ''' name, not by numeric size.
    ''' </summary>
    Public Enum RagStatus
        Amber = 0
        Green = 1
        Red = 2
    End Enum

    Public aVelvidexModule As VelvidexModule = VelvidexModule.Portfolio
    Public aSelectionType As SelectionType = SelectionType.None
    Public mstrProjectName As String

    Public mbAccessDatabase As Boolean
    Public mbSubProgProjects As Boolean
    Public mstrLicenceKey As String
    Public mstrLicenceCompany As String

    Public mstrProgrammeName As String = ""
    Public mintCurrentProgId As Integer = 0
    Public mstrProgrammeCode As String = ""
    Public mintCurrentProjectId As Integer = 0
    Public mstrProjectCode As String = ""
    Public mintCurrentOrgLevelId As Integer = 1
    Public mstrCurrentOrgLevelName As String = ""
    Public mstrCurrentOption As String = ""
    Public mstrCompanyCode As String
    Public tnMainNode As TreeNode
    Public tnRootNode As TreeNode
    Public mstrCurrentTagID As String
    Public mbReadOnly As Boolean = False
    Public mbTreeviewCancelSelect As Boolean = False
    Public mbTermsRequired As Boolean = True
    Public mstrRegionalSetting As String = ""
    Public mstrThousandSeparator As String = ""
    Public mstrDecimalSeparator As String = ""
    Public mstrCurrencySymbol As String = ""
    Public mbRefresh As Boolean
    Public mbXMLData As Boolean = False
    Public mstrDatabasePath As String = ""
    Public mstrConn As String = ""
    Public mstrApplicationPath As String = ""
    Public mstrDatabaseProvider As String = ""
    Public mstrDatabasePassword As String = ""

    Public mbNewLicenceEntered As Boolean = False
    Public mbLicenceCheckOn As Boolean = True
    Public mbLicenceFailure As Boolean = False
    Public mbSingleUser As Boolean = False
    Public mintLicenceUsers As Integer = 0
    Public mintCurrentUsers As Integer = 0
    Public mstrCurrentMessage As String

    ''' <summary>
    ''' The upper bound is 5, so the array has six slots, indices 0 to 5.
    ''' </summary>
    Public mstrCurrentParentSelection(5) As String
    Public mbUserAccessTable As Boolean = True
    Public mbLevelRestrictions As Boolean = False
    Public mbInitiativesExcluded As Boolean = False

    ' Public Data Values
    '-------------------
    Public sysNull As DBNull

    ' Public User Structures
    '-----------------------
    Structure User
        Public UserName As String
        Public UserID As String
        Public UserPassword As String
        Public UserLevel As Integer
        Public UserAccess As Integer
        Public UserOrganisations As String
        Public UserProgrammes As String
        Public UserProjects As String
    End Structure

    ''' <summary>
    ''' There is one shared instance, and because User is a structure, assigning it to another
    ''' variable copies its fields.
    ''' </summary>
    Public VelvidexUser As User

End Module
