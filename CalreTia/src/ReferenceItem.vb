' Writes a name and a disabled flag into one of several lookup tables, chosen by table name at
' call time, and records the change in the audit trail. Update works out the key column from the
' table name. It then loads or creates the row through an OleDb or SqlClient adapter selected by
' SETTINGS.IsAccessDb, writes the row back, and for a new row reads the generated key into
' ReferenceId. Retrieve reports whether its query returned any row.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class ReferenceItem
#Region "PRIVATE PROPERTIES"
    Private dsReference As DataSet
    Private mintReferenceId As Integer
    Private mstrReferenceName As String
    Private mstrReferenceCode As String
    Private mbReferenceDisabled As Boolean
    Private mdatReferenceModifiedDate As Date
    Private mintReferenceModifiedBy As Integer

#End Region

#Region "PUBLIC PROPERTIES"
    Property ReferenceId() As Integer
        Get
            Return mintReferenceId
        End Get
        Set(ByVal Value As Integer)
            mintReferenceId = Value
        End Set
    End Property
    Property ReferenceName() As String
        Get
            Return mstrReferenceName
        End Get
        Set(ByVal Value As String)
            mstrReferenceName = Value
        End Set
    End Property
    Property ReferenceCode() As String
        Get
            Return mstrReferenceCode
        End Get
        Set(ByVal Value As String)
            mstrReferenceCode = Value
        End Set
    End Property
    Property ReferenceDisabled() As Boolean
        Get
            Return mbReferenceDisabled
        End Get
        Set(ByVal Value As Boolean)
            mbReferenceDisabled = Value
        End Set
    End Property
    Property ReferenceModifiedDate() As Date
        Get
            Return mdatReferenceModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatReferenceModifiedDate = Value
        End Set
    End Property
    Property ReferenceModifiedBy() As Integer
        Get
            Return mintReferenceModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintReferenceModifiedBy = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returns True only when the fetched dataset holds at least one row; errors go to
    ''' ExceptionHandler and return False.
    ''' </summary>
    Function Retrieve(ByVal intRefNumber As Integer, Optional ByVal bRetrieveChildren As Boolean = False) As Boolean

        On Error GoTo RetrieveError

        Dim dsItem As New DataSet
        Dim dRow As DataRow
        Dim strSQLQuery As String
        Dim bFound As Boolean

        strSQLQuery = ""
        Call RetrieveDataSet(dsItem, strSQLQuery, "")

        If dsItem.Tables.Count > 0 Then
            If dsItem.Tables(0).Rows.Count > 0 Then
                dRow = dsItem.Tables(0).Rows(0)

                dRow = Nothing

                bFound = True

            End If

        End If

        dsItem.Dispose()
        dsItem = Nothing

        Retrieve = bFound

        Exit Function

RetrieveError:

        Retrieve = False
        Call ExceptionHandler()

    End Function

    Public Function Update(ByVal strTableName As String, ByVal intRefNumber As Integer, ByVal intUserID As Integer, Optional ByVal bNewItem As Boolean = False) As Boolean

        ' **********************************************************************************************
        ' Description   :   Update ReferenceItem - Parent of these tables (related by intRefNumber) - mntPersonnel; mntProjects;
        '                   mntDepartment; JointUnit; mntContractor; mntEngTypes - which become the 'mnt' tables
        ' Parameters    :   Various properties have been set publicly - Access through the .Updated method
        ' Returns       :   TRUE if it completed OK
        ' **********************************************************************************************

        Dim OleDbcnTmp As OleDbConnection
        Dim SQLcnTmp As SqlConnection
        Dim OleDbdaTmp As OleDbDataAdapter
        Dim SQLdaTmp As SqlDataAdapter
        Dim cBuilder As OleDbCommandBuilder
        Dim SQLCommandBuilder As SqlCommandBuilder

        Dim dsUpdate As New DataSet
        Dim dRow As DataRow
        Dim strSQLQuery, strActivity, strType, strKeyDescription, strTitle As String
        Dim bUpdate As Boolean = False

        On Error GoTo UpdateError

        ' Returns False without touching the database when an existing item has id 0 or when no
        ' table is named.
        If intRefNumber = 0 And Not bNewItem Then Exit Function

        If strTableName = "" Then Exit Function

        ' The key column is the table name plus "Id", so mntProjects gives mntProjectsId;
        ' mntPersonnel is the one exception and is keyed by mntPersonId.
        strKeyDescription = strTableName & "Id"

        strTitle = strTableName
        If strTableName = "mntPersonnel" Then
            strKeyDescription = "mntPersonId"
        End If

        If bNewItem Then
            ' An always-false condition returns an empty table with the column schema, which the
            ' command builder needs to produce the INSERT for the row added below.
            strSQLQuery = "SELECT * FROM " & strTableName & " WHERE 1=0"
        Else
            strSQLQuery = "SELECT * FROM " & strTableName & " WHERE " & strKeyDescription & " = " & intRefNumber.ToString
        End If

        If SETTINGS.IsAccessDb Then
            OleDbcnTmp = New OleDbConnection(SETTINGS.DbConnStr)
            OleDbdaTmp = New OleDbDataAdapter(strSQLQuery, OleDbcnTmp)
            cBuilder = New OleDbCommandBuilder(OleDbdaTmp)
            OleDbdaTmp.Fill(dsUpdate)
        Else
            SQLcnTmp = New SqlConnection(SETTINGS.DbConnStr)
            SQLdaTmp = New SqlDataAdapter(strSQLQuery, SQLcnTmp)
            SQLCommandBuilder = New SqlCommandBuilder(SQLdaTmp)
            SQLdaTmp.Fill(dsUpdate)
        End If

        If dsUpdate.Tables.Count > 0 Then
            If bNewItem Then
                dRow = dsUpdate.Tables(0).NewRow()
                dsUpdate.Tables(0).Rows.Add(dRow)
            End If

            If dsUpdate.Tables(0).Rows.Count > 0 Then
                dRow = dsUpdate.Tables(0).Rows(0)

                ' Personnel rows get the name in both surname and forenames and keep their
                ' disabled flag. Other tables store the name in a column named like the table
                ' itself, for example mntProjects.mntProjects, and the flag in mntItemDisabled.
                If strTableName = "mntPersonnel" Then
                    dRow("mntPersonSurname") = mstrReferenceName
                    dRow("mntPersonForenames") = mstrReferenceName
                Else
                    dRow(strTableName) = mstrReferenceName
                    dRow("mntItemDisabled") = mbReferenceDisabled
                End If
                dRow = Nothing

                If SETTINGS.IsAccessDb Then
                    If bNewItem Then
                        ' The handler is attached only for inserts and runs during the adapter's
                        ' Update call below, before the key is read back.
                        AddHandler OleDbdaTmp.RowUpdated, AddressOf OnRowUpdatedOleDBMainKey
                    End If
                    OleDbdaTmp.Update(dsUpdate)
                    OleDbcnTmp.Close()
                    OleDbdaTmp.Dispose()
                    OleDbdaTmp = Nothing
                Else
                    If bNewItem Then
                        AddHandler SQLdaTmp.RowUpdated, AddressOf OnRowUpdatedSQLMainKey
                    End If
                    SQLdaTmp.Update(dsUpdate)
                    SQLcnTmp.Close()
                    SQLdaTmp.Dispose()
                    SQLdaTmp = Nothing
                End If

                If bNewItem Then
                    ' The key is read back after the adapter's Update, and intRefNumber takes it
                    ' too, so the audit entry names the new row.
                    mintReferenceId = CInt(dsUpdate.Tables(0).Rows(0)(strKeyDescription))
                    intRefNumber = mintReferenceId
                End If
                bUpdate = True
            End If
        End If
        dsUpdate.Dispose()
        dsUpdate = Nothing

        ' The audit entry is written even when no row matched, in which case Update returns False.
        ' It uses the local clock and intUserID, not ReferenceModifiedDate or ReferenceModifiedBy.
        strActivity = CStr(IIf(bNewItem, "New Reference item created", "Reference item details updaded"))
        strType = CStr(IIf(bNewItem, "A", "U"))

        Call UpdateAuditTrail("MNT", intRefNumber, 0, 0, strTableName, strType, strActivity, Date.Now, intUserID)

        Update = bUpdate

        Exit Function

UpdateError:
        Update = False
        Call ExceptionHandler()

    End Function
End Class
