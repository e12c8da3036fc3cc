Imports System.Data.OleDb
Imports System.Data.SqlClient
''' <summary>
''' Holds program-wide state as public module variables that any code can read or change: the
''' signed-in user's name, id and password, database path, connection string, provider and password,
''' licence details and user counts, and one OLE DB and one SQL Server connection, plus the User
''' record and UpdateAction types.
''' </summary>
Module Velvidex

  Public Enum UpdateAction

    Delete
    Update
    Add

  End Enum

  ''' <summary>
  ''' Because User is a structure, assigning VelvidexUser to another variable copies its fields
  ''' rather than sharing them.
  ''' </summary>
  Friend Structure User

    Public UserName As String
    Public UserID As String
    Public UserPassword As String
    Public UserLevel As Integer
    Public UserAccess As Integer
    Public UserOrganisations As String
    Public UserProgrammes As String
    Public UserProjects As String

  End Structure

  Public mbReadOnly As Boolean = False
  Public mstrCurrentPassword As String = ""
  Public mstrCurrentUserName As String = ""
  Public mstrCurrentUserId As String = ""
  Public mstrCurrentMessage As String

  Public mstrMessageCaption As String = "WelleRio User Maintenance"
  Public VelvidexUser As User
  Public mbXMLData As Boolean = False
  Public sysNull As DBNull
  Public mstrDatabasePath As String = ""
  Public mstrConn As String = ""
  Public mstrApplicationPath As String = ""
  Public mstrDatabasePassword As String = ""
  Public mstrDatabaseProvider As String = ""
  Public mbAccessDatabase As Boolean
  Public mbLicenceCheckOn As Boolean = True
  Public mbLicenceFailure As Boolean = False
  Public mstrLicenceKey As String
  Public mstrLicenceCompany As String
  ''' <summary>
  ''' Both counts start at 0 until something assigns them.
  ''' </summary>
  Public mintLicenceUsers As Integer = 0
  Public mintCurrentUsers As Integer = 0
  Public mbSubProgProjects As Boolean
  ''' <summary>
  ''' Two connection fields exist side by side, one per client library, next to the mbAccessDatabase
  ''' flag.
  ''' </summary>
  Public cnOleDB As OleDbConnection
  Public cnSQL As SqlConnection

End Module
