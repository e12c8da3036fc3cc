''' <summary>
''' Holds one row of the mntUser table, plus the surname and forenames of the personnel record with
''' the same id, and moves it to and from the database. The constructor stores the
''' Access-or-SQL-Server choice and the connection string. Retrieve loads the fields through a join,
''' Clear resets them for a new user, and Update writes them back through an OleDb or SqlClient data
''' adapter and records an audit entry. Unlike a person, a new user's id is not generated by the
''' database but taken from UserId. Retrieve and Update return False on any runtime error.
''' </summary>
Public Class User

    '*************************************************************************************************
    'NAME:              User
    'PURPOSE:           Represents a User object in the system
    '                   User object properties are initialised and then the Retrieve() method is called
    '                   to obtain the details held on the system for that user
    '*************************************************************************************************

    '*** Private Collections
    ' ***There are no Children or Subsidiary objects associated with Users 
    Private dsUser As DataSet

    '*** Represents the DB fields
    '*** Private Properties
    Private mintUserId As Integer
    Private mstrUserName As String
    Private mstrUserDisplayName As String
    ''' <summary>
    ''' This field holds the same text that is read from and written to the column; this class
    ''' applies no transformation to it.
    ''' </summary>
    Private mstrUserPassword As String
    ''' <summary>
    ''' Access and level are 0 when the stored value is missing or not numeric, and after Clear.
    ''' </summary>
    Private mintUserAccess As Integer
    Private mintUserLevel As Integer
    Private mbUserDisabled As Boolean
    ''' <summary>
    ''' The two name fields come only from the join in Retrieve; Update does not write them.
    ''' </summary>
    Private mstrPersonSurname As String
    Private mstrPersonForenames As String
    ''' <summary>
    ''' Date.MinValue when the stored value is not a date. Clear sets it from the local clock with
    ''' Now, and Update writes server time to the row instead of this value.
    ''' </summary>
    Private mdatUserModifiedDate As Date
    ''' <summary>
    ''' Update does not use this field; it records Val(mstrCurrentUserId) as the modifier.
    ''' </summary>
    Private mintUserModifiedBy As Integer

    '*** Public Accessors
    '*** Public Properties
    Public Property UserId() As Integer
        Get
            Return mintUserId
        End Get
        Set(ByVal Value As Integer)
            mintUserId = Value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return mstrUserName
        End Get
        Set(ByVal Value As String)
            mstrUserName = Value
        End Set
    End Property
    Public Property UserDisplayName() As String
        Get
            Return mstrUserDisplayName
        End Get
        Set(ByVal Value As String)
            mstrUserDisplayName = Value
        End Set
    End Property
    Public Property UserPassword() As String
        Get
            Return mstrUserPassword
        End Get
        Set(ByVal Value As String)
            mstrUserPassword = Value
        End Set
    End Property
    Public Property UserAccess() As Integer
        Get
            Return mintUserAccess
        End Get
        Set(ByVal Value As Integer)
            mintUserAccess = Value
        End Set
    End Property
    Public Property UserLevel() As Integer
        Get
            Return mintUserLevel
        End Get
        Set(ByVal Value As Integer)
            mintUserLevel = Value
        End Set
    End Property
    Public Property UserDisabled() As Boolean
        Get
            Return mbUserDisabled
        End Get
        Set(ByVal Value As Boolean)
            mbUserDisabled = Value
        End Set
    End Property
    Public Property PersonSurname() As String
        Get
            Return mstrPersonSurname
        End Get
        Set(ByVal Value As String)
            mstrPersonSurname = Value
        End Set
    End Property
    Public Property PersonForenames() As String
        Get
            Return mstrPersonForenames
        End Get
        Set(ByVal Value As String)
            mstrPersonForenames = Value
        End Set
    End Property
    Public Property UserModifiedDate() As Date
        Get
            Return mdatUserModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatUserModifiedDate = Value
        End Set
    End Property
    Public Property UserModifiedBy() As Integer
        Get
            Return mintUserModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintUserModifiedBy = Value
        End Set
    End Property

    '*** Constructors
    Public Sub New( _
            ByVal AccessDatabase As Boolean, _
            ByVal ConnectionString As String)

        '*** Create a new instance of this object
        mbAccessDatabase = AccessDatabase
        mstrConn = ConnectionString

    End Sub

    '*** Public Methods
    Public Function Retrieve(ByVal intRefNumber As Integer, _
            Optional ByVal bRetrieveChildren As Boolean = False) As Boolean
        ' Any runtime error jumps to ErrLabel, which calls ExceptionHandler and returns False.
        On Error GoTo ErrLabel

        '*************************************************************************************************
        'NAME:          Retrieve
        'PURPOSE:       Retrieves the details of a specific User from the Database
        'PARAMETERS:    intRefNumber - The ID of the User we wish to retrieve
        '               bRetrieveChildren - Indicates that all child objects should be retrieved also
        'RETURNS:       Boolean - True if successful
        '*************************************************************************************************
        Dim strSQL As String
        Dim drData As DataRow
        Dim dsPerson As New DataSet
        Dim bDataFound As Boolean = False

        ' The LEFT JOIN keeps the user even when no personnel row has an id equal to the user id.
        ' The two name columns are then null and become empty strings.
        strSQL = "SELECT u.*,p.mntPersonSurname, p.mntPersonForenames " & _
                    " FROM mntUser u LEFT JOIN mntPersonnel p on u.mntUserId = p.mntPersonId " & _
                    " WHERE mntUserId = " & intRefNumber

        RetrieveDataSet(dsPerson, strSQL, "")

        '*** Load the User Recordset and populate the relevant properties
        If dsPerson.Tables.Count > 0 Then
            ' When no user matches, the fields keep their previous values and the method returns
            ' False.
            If dsPerson.Tables(0).Rows.Count > 0 Then

                drData = dsPerson.Tables(0).Rows(0)

                ' The id is assigned without an IsNumeric guard, so a value that won't convert
                ' goes to ErrLabel.
                mintUserId = drData("mntUserId")
                mstrUserName = drData("mntUserName").ToString
                mstrUserDisplayName = drData("mntUserDisplayName").ToString
                mstrUserPassword = drData("mntUserPassword").ToString
                ' IIf evaluates both branches, and the resulting Object is converted implicitly.
                ' Text "3" gives 3, while a null gives "" and so 0.
                mintUserAccess = IIf(IsNumeric(drData("mntUserAccess").ToString), drData("mntUserAccess").ToString, 0)
                mintUserLevel = IIf(IsNumeric(drData("mntUserLevel").ToString), drData("mntUserLevel").ToString, 0)
                ' Only the text "1" counts as disabled; Update stores the flag as 1 or 0 to match.
                mbUserDisabled = IIf(drData("mntUserDisabled").ToString = "1", True, False)
                mstrPersonSurname = drData("mntPersonSurname").ToString
                mstrPersonForenames = drData("mntPersonForenames").ToString
                mdatUserModifiedDate = IIf(IsDate(drData("mntUserModifiedDate").ToString), drData("mntUserModifiedDate").ToString, Date.MinValue)
                mintUserModifiedBy = IIf(IsNumeric(drData("mntUserModifiedBy").ToString), drData("mntUserModifiedBy").ToString, 0)
                drData = Nothing

                bDataFound = True

            End If
        End If

        dsPerson.Dispose()
        dsPerson = Nothing

        Return bDataFound

ErrLabel:
        bDataFound = False
        ExceptionHandler()
        Return bDataFound

    End Function
    ''' <summary>
    ''' Resets the fields for a new user; Integer fields given Nothing become 0. It always returns
    ''' True.
    ''' </summary>
    Public Function Clear() As Boolean

        '*************************************************************************************************
        'NAME:          Clear
        'PURPOSE:       Clears the Public properties 
        '*************************************************************************************************

        mintUserId = Nothing
        mstrUserName = ""
        mstrUserDisplayName = ""
        mstrUserPassword = ""
        mstrPersonSurname = ""
        mstrPersonForenames = ""
        mintUserAccess = Nothing
        mintUserLevel = Nothing
        mbUserDisabled = False

        mdatUserModifiedDate = Now
        mintUserModifiedBy = Nothing

        Return True

    End Function
    ''' <summary>
    ''' Writes the fields to mntUser. It inserts a row when bNewItem is set and otherwise updates
    ''' the row whose id is intRefNumber. It returns True only when a row was written.
    ''' </summary>
    Public Function Update(ByVal intRefNumber As Integer, _
        Optional ByVal bNewItem As Boolean = False) As Boolean

        '*************************************************************************************************
        'NAME:          Update
        'PURPOSE:       Updates or creates a User in the DB
        'PARAMETERS:    intRefNumber - The ID of the User we wish to update
        'RETURNS:       Boolean - True if successful
        '*************************************************************************************************

        On Error GoTo ErrLabel

        Dim daMaster As System.Data.OleDb.OleDbDataAdapter
        Dim cmbMaster As System.Data.OleDb.OleDbCommandBuilder
        Dim daMasterSQL As System.Data.SqlClient.SqlDataAdapter
        Dim cmbMasterSQL As System.Data.SqlClient.SqlCommandBuilder
        Dim dsMast As New DataSet
        Dim drNewMast As DataRow
        Dim strLogDescription As String
        Dim strLogAction As String
        Dim strSQL As String
        Dim bDataUpdated As Boolean = False

        '*** Must have an ID to perform an update
        If intRefNumber = Nothing Then
            ' Zero is rejected whether or not bNewItem is set, so even a new user needs a nonzero
            ' intRefNumber, which is also the id the audit entry records.
            Exit Function
        End If

        If bNewItem Then
            ' This condition matches no row, but it gives Fill the table's columns for the new
            ' row.
            strSQL = "SELECT * FROM mntUser WHERE 1=0"
        Else
            strSQL = "SELECT * FROM mntUser WHERE mntUserId = " & intRefNumber.ToString
        End If

        '*** Retrieve the record to be updated into a recordset

        If mbAccessDatabase = True Then

            cnOleDB = New System.Data.OleDb.OleDbConnection(mstrConn)
            daMaster = New System.Data.OleDb.OleDbDataAdapter(strSQL, cnOleDB)
            ' Creating the command builder lets the adapter's Update generate INSERT and UPDATE
            ' commands; it is not referenced afterwards.
            cmbMaster = New System.Data.OleDb.OleDbCommandBuilder(daMaster)
            daMaster.Fill(dsMast)

        Else

            cnSQL = New System.Data.SqlClient.SqlConnection(mstrConn)
            daMasterSQL = New System.Data.SqlClient.SqlDataAdapter(strSQL, cnSQL)
            cmbMasterSQL = New System.Data.SqlClient.SqlCommandBuilder(daMasterSQL)
            daMasterSQL.Fill(dsMast)

        End If

        If dsMast.Tables.Count > 0 Then
            If bNewItem Then
                drNewMast = dsMast.Tables(0).NewRow
                ' The new row's key is taken from UserId, which the caller sets. No generated id
                ' is read back and no RowUpdated handler is attached.
                drNewMast.Item("mntUserId") = mintUserId
                dsMast.Tables(0).Rows.Add(drNewMast)
            End If
            ' For an update whose id does not exist there are no rows. Nothing is saved, no audit
            ' entry is made and False is returned.
            If dsMast.Tables(0).Rows.Count > 0 Then
                With dsMast.Tables(0).Rows(0)
                    .Item("mntUserName") = mstrUserName
                    .Item("mntUserDisplayName") = mstrUserDisplayName
                    .Item("mntUserPassword") = mstrUserPassword
                    .Item("mntUserAccess") = mintUserAccess
                    .Item("mntUserLevel") = mintUserLevel
                    .Item("mntUserDisabled") = IIf(mbUserDisabled, 1, 0)

                    .Item("mntUserModifiedDate") = ServerDateTime()
                    ' Val takes the leading number of the text: "42" gives 42 and an empty string
                    ' gives 0. The modifier recorded is the current user, not UserModifiedBy.
                    .Item("mntUserModifiedBy") = Val(mstrCurrentUserId)

                End With

                If mbAccessDatabase = True Then
                    daMaster.Update(dsMast)
                    cnOleDB.Close()
                    daMaster.Dispose()
                    daMaster = Nothing
                Else
                    ' Update issues an INSERT or an UPDATE according to the row's state, and then
                    ' the connection is closed.
                    daMasterSQL.Update(dsMast)
                    cnSQL.Close()
                    daMasterSQL.Dispose()
                    daMasterSQL = Nothing
                End If

                bDataUpdated = True

            End If
        End If

        dsMast.Dispose()
        dsMast = Nothing

        strLogDescription = IIf(bNewItem, _
            "New User created", _
            "User details updaded")
        strLogAction = IIf(bNewItem, "A", "U")


        ' The audit entry is written only after a save. It logs intRefNumber as the record id and
        ' the current user as the author.
        If bDataUpdated Then
            UpdateAuditTrail("MNT", intRefNumber, 0, 0, "mntUser", strLogAction, strLogDescription, Val(mstrCurrentUserId))
        End If

        Return bDataUpdated

' Errors from the audit call land here as well, so False may follow a save that already reached
' the database.
ErrLabel:
        bDataUpdated = False
        ExceptionHandler()
        Return bDataUpdated

    End Function

End Class
