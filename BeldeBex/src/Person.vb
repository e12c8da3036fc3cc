''' <summary>
''' Holds one row of the mntPersonnel table as typed fields and moves it to and from the database.
''' The constructor stores the Access-or-SQL-Server choice and the connection string, which Update
''' uses to pick between OleDb and SqlClient. Retrieve copies the row matching an id into the
''' fields, turning null or malformed values into empty strings, False, 0 or Date.MinValue. Clear
''' resets the fields for a new entry. Callers then set properties and call Update, which writes the
''' fields back through a data adapter, reads back a newly generated id and records an audit entry.
''' Retrieve and Update both return False on any runtime error after calling ExceptionHandler.
''' </summary>
Public Class Person

    '*************************************************************************************************
    'NAME:              Person
    'PURPOSE:           Represents a Person object in the system
    '                   Person object properties are initialised and then the Retrieve() method is called
    '                   to obtain the details held on the system for that person
    '*************************************************************************************************

    '*** Private Collections
    ' ***There are no Children or Subsidiary objects associated with People 
    Private dsPerson As DataSet

    '*** Represents the DB fields
    '*** Private Properties
    Private mintPersonId As Integer
    ''' <summary>
    ''' Retrieve fills the text fields with ToString, so a null column becomes an empty string
    ''' rather than Nothing.
    ''' </summary>
    Private mstrPersonSurname As String
    Private mstrPersonForenames As String
    Private mstrPersonReportInitials As String
    Private mstrPersonTitle As String
    Private mstrPersonNotes As String
    Private mstrPersonAddress As String
    Private mstrPersonTelOffice As String
    Private mstrPersonTelHome As String
    Private mstrPersonFax As String
    Private mstrPersonMobile As String
    Private mstrPersonEmail As String
    Private mstrPersonCompany As String
    Private mstrPersonDepartment As String
    Private mstrPersonJobTitle As String
    ''' <summary>
    ''' Retrieve sets the three flags below to True only when the column's text is exactly "1". Any
    ''' other text, including the empty string a null gives, yields False.
    ''' </summary>
    Private mbPersonExternal As Boolean
    Private mbPersonManagement As Boolean
    Private mbPersonRetired As Boolean
    ''' <summary>
    ''' Zero whenever the stored rate is missing or not numeric, and after Clear.
    ''' </summary>
    Private mdecPersonInternalRate As Decimal
    ''' <summary>
    ''' Neither Retrieve nor Clear sets this field; it changes only through its property.
    ''' </summary>
    Private mdatRecordRetrievedDate As Date
    ''' <summary>
    ''' Date.MinValue when the stored value is not a date. Clear sets it to server time, and Update
    ''' writes a fresh server time to the row instead of this value.
    ''' </summary>
    Private mdatPersonModifiedDate As Date
    ''' <summary>
    ''' Update writes this to the row and also passes it to the audit trail as the user who made the
    ''' change, so the caller sets it before saving.
    ''' </summary>
    Private mintPersonModifiedBy As Integer

    '*** Public Accessors
    '*** Public Properties
    Public Property PersonId() As Integer
        Get
            Return mintPersonId
        End Get
        Set(ByVal Value As Integer)
            mintPersonId = Value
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
    Public Property PersonReportInitials() As String
        Get
            Return mstrPersonReportInitials
        End Get
        Set(ByVal Value As String)
            mstrPersonReportInitials = Value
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
    Public Property PersonTitle() As String
        Get
            Return mstrPersonTitle
        End Get
        Set(ByVal Value As String)
            mstrPersonTitle = Value
        End Set
    End Property
    Public Property PersonNotes() As String
        Get
            Return mstrPersonNotes
        End Get
        Set(ByVal Value As String)
            mstrPersonNotes = Value
        End Set
    End Property
    Public Property PersonAddress() As String
        Get
            Return mstrPersonAddress
        End Get
        Set(ByVal Value As String)
            mstrPersonAddress = Value
        End Set
    End Property
    Public Property PersonTelOffice() As String
        Get
            Return mstrPersonTelOffice
        End Get
        Set(ByVal Value As String)
            mstrPersonTelOffice = Value
        End Set
    End Property
    Public Property PersonTelHome() As String
        Get
            Return mstrPersonTelHome
        End Get
        Set(ByVal Value As String)
            mstrPersonTelHome = Value
        End Set
    End Property
    Public Property PersonFax() As String
        Get
            Return mstrPersonFax
        End Get
        Set(ByVal Value As String)
            mstrPersonFax = Value
        End Set
    End Property
    Public Property PersonMobile() As String
        Get
            Return mstrPersonMobile
        End Get
        Set(ByVal Value As String)
            mstrPersonMobile = Value
        End Set
    End Property
    Public Property PersonEmail() As String
        Get
            Return mstrPersonEmail
        End Get
        Set(ByVal Value As String)
            mstrPersonEmail = Value
        End Set
    End Property
    Public Property PersonCompany() As String
        Get
            Return mstrPersonCompany
        End Get
        Set(ByVal Value As String)
            mstrPersonCompany = Value
        End Set
    End Property
    Public Property PersonDepartment() As String
        Get
            Return mstrPersonDepartment
        End Get
        Set(ByVal Value As String)
            mstrPersonDepartment = Value
        End Set
    End Property
    Public Property PersonJobTitle() As String
        Get
            Return mstrPersonJobTitle
        End Get
        Set(ByVal Value As String)
            mstrPersonJobTitle = Value
        End Set
    End Property
    Public Property PersonExternal() As Boolean
        Get
            Return mbPersonExternal
        End Get
        Set(ByVal Value As Boolean)
            mbPersonExternal = Value
        End Set
    End Property
    Public Property PersonManagement() As Boolean
        Get
            Return mbPersonManagement
        End Get
        Set(ByVal Value As Boolean)
            mbPersonManagement = Value
        End Set
    End Property
    Public Property PersonRetired() As Boolean
        Get
            Return mbPersonRetired
        End Get
        Set(ByVal Value As Boolean)
            mbPersonRetired = Value
        End Set
    End Property
    Public Property PersonInternalRate() As Decimal
        Get
            Return mdecPersonInternalRate
        End Get
        Set(ByVal Value As Decimal)
            mdecPersonInternalRate = Value
        End Set
    End Property
    Public Property RecordRetrievedDate() As Date
        Get
            Return mdatRecordRetrievedDate
        End Get
        Set(ByVal Value As Date)
            mdatRecordRetrievedDate = Value
        End Set
    End Property
    Public Property PersonModifiedDate() As Date
        Get
            Return mdatPersonModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatPersonModifiedDate = Value
        End Set
    End Property
    Public Property PersonModifiedBy() As Integer
        Get
            Return mintPersonModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintPersonModifiedBy = Value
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
        ' Any runtime error from here on jumps to ErrLabel, which calls ExceptionHandler and
        ' returns False. A failure and a missing person therefore both give False.
        On Error GoTo ErrLabel

        '*************************************************************************************************
        'NAME:          Retrieve
        'PURPOSE:       Retrieves the details of a specific Person from the Database
        'PARAMETERS:    intRefNumber - The ID of the Person we wish to retrieve
        '               bRetrieveChildren - Indicates that all child objects should be retrieved also
        'RETURNS:       Boolean - True if successful
        '*************************************************************************************************
        Dim strSQL As String
        Dim drData As DataRow
        ' This local DataSet hides the class field of the same name, so the field is never filled
        ' here.
        Dim dsPerson As New DataSet
        Dim bDataFound As Boolean = False

        ' The id is appended as a number: 42 gives "SELECT * FROM mntPersonnel WHERE mntPersonId =
        ' 42".
        strSQL = "SELECT * FROM mntPersonnel WHERE mntPersonId = " & intRefNumber

        ' RetrieveDataSet fills the DataSet from the query; only its first table and first row are
        ' read below.
        RetrieveDataSet(dsPerson, strSQL, "")

        '*** Load the Person Recordset and populate the relevant properties
        If dsPerson.Tables.Count > 0 Then
            ' When no row matches, every field keeps its previous value and the method returns
            ' False.
            If dsPerson.Tables(0).Rows.Count > 0 Then

                drData = dsPerson.Tables(0).Rows(0)
                ' Unlike the other numeric columns, this one has no IsNumeric guard. A value that
                ' won't convert raises an error that goes to ErrLabel.
                mintPersonId = drData("mntPersonId")

                mstrPersonSurname = drData("mntPersonSurname").ToString
                mstrPersonForenames = drData("mntPersonForenames").ToString
                mstrPersonReportInitials = drData("mntPersonReportInitials").ToString
                mstrPersonTitle = drData("mntPersonTitle").ToString
                ' Address and notes are trimmed, which undoes the single space Update stores for
                ' empty values on Access: " " comes back as "".
                mstrPersonAddress = Trim(drData("mntPersonAddress").ToString)
                mstrPersonCompany = drData("mntPersonCompany").ToString
                mstrPersonDepartment = drData("mntPersonDepartment").ToString
                mstrPersonEmail = drData("mntPersonEmail").ToString
                mbPersonExternal = IIf(drData("mntPersonExternal").ToString = "1", True, False)
                mstrPersonFax = drData("mntPersonFax").ToString
                mstrPersonJobTitle = drData("mntPersonJobTitle").ToString
                mbPersonManagement = IIf(drData("mntPersonManagement").ToString = "1", True, False)
                mstrPersonMobile = drData("mntPersonMobile").ToString
                mstrPersonNotes = Trim(drData("mntPersonNotes").ToString)
                mbPersonRetired = IIf(drData("mntPersonRetired").ToString = "1", True, False)
                mstrPersonTelHome = drData("mntPersonTelHome").ToString
                mstrPersonTelOffice = drData("mntPersonTelOffice").ToString
                ' IIf evaluates both branches and returns an Object that is converted implicitly.
                ' Text "12.50" becomes 12.5, while a null gives text "", fails IsNumeric and
                ' yields 0.
                mdecPersonInternalRate = IIf(IsNumeric(drData("mntPersonInternalRate").ToString), drData("mntPersonInternalRate").ToString, 0)

                ' The date follows the same pattern: an unparseable or null value gives
                ' Date.MinValue.
                mdatPersonModifiedDate = IIf(IsDate(drData("mntPersonModifiedDate").ToString), drData("mntPersonModifiedDate").ToString, Date.MinValue)
                mintPersonModifiedBy = IIf(IsNumeric(drData("mntPersonModifiedBy").ToString), drData("mntPersonModifiedBy").ToString, 0)

                drData = Nothing

                bDataFound = True

            End If
        End If

        dsPerson.Dispose()
        dsPerson = Nothing

        ' Returning here keeps the success path from falling into the error handler below.
        Return bDataFound

' Reached only through On Error; ExceptionHandler is called and False is returned.
ErrLabel:
        bDataFound = False
        ExceptionHandler()
        Return bDataFound

    End Function
    ''' <summary>
    ''' Resets the fields so a new person can be entered. Integer and Decimal fields given Nothing
    ''' become 0, so PersonId reads 0 afterwards. The connection settings from the constructor and
    ''' RecordRetrievedDate are left as they are. It always returns True.
    ''' </summary>
    Public Function Clear() As Boolean

        '*************************************************************************************************
        'NAME:          Clear()
        'PURPOSE:       Clears the Public properties 
        '*************************************************************************************************

        mintPersonId = Nothing
        mstrPersonSurname = ""
        mstrPersonForenames = ""
        mstrPersonReportInitials = ""
        mstrPersonTitle = ""
        mstrPersonAddress = ""
        mstrPersonCompany = ""
        mstrPersonDepartment = ""
        mstrPersonEmail = ""
        mbPersonExternal = False
        mstrPersonFax = ""
        mstrPersonJobTitle = ""
        mbPersonManagement = False
        mstrPersonMobile = ""
        mstrPersonNotes = ""
        mbPersonRetired = False
        mstrPersonTelHome = ""
        mstrPersonTelOffice = ""
        mdecPersonInternalRate = Nothing

        ' The modified date becomes the server's current time rather than an empty date.
        mdatPersonModifiedDate = ServerDateTime()
        mintPersonModifiedBy = Nothing

        Return True

    End Function
    ''' <summary>
    ''' Writes the fields to mntPersonnel. With bNewItem it inserts a new row, and afterwards
    ''' PersonId holds the id the database assigned. Otherwise it updates the row whose id is
    ''' intRefNumber. It returns True only when a row was written.
    ''' </summary>
    Public Function Update(ByVal intRefNumber As Integer, _
        Optional ByVal bNewItem As Boolean = False) As Boolean

        '*************************************************************************************************
        'NAME:          Update
        'PURPOSE:       Updates or creates a Person in the DB
        'PARAMETERS:    intRefNumber - The ID of the Person we wish to update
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
        If intRefNumber = Nothing And bNewItem = False Then
            ' An id of 0 is allowed only for a new item. Otherwise this exit returns the default
            ' False without touching the database or the audit trail.
            Exit Function
        End If

        If bNewItem Then
            ' This condition matches no row, but Fill still creates the table with the
            ' mntPersonnel columns, which gives the new row its schema.
            strSQL = "SELECT * FROM mntPersonnel WHERE 1=0"
        Else
            strSQL = "SELECT * FROM mntPersonnel WHERE mntPersonId = " & intRefNumber.ToString
        End If

        '*** Retrieve the record to be updated into a recordset
        If mbAccessDatabase = True Then

            ' Fill opens and closes the connection itself, so no explicit Open is needed before
            ' it.
            cnOleDB = New System.Data.OleDb.OleDbConnection(mstrConn)
            daMaster = New System.Data.OleDb.OleDbDataAdapter(strSQL, cnOleDB)
            ' The command builder is not referenced again. Creating it lets the adapter's Update
            ' generate INSERT and UPDATE commands from the SELECT.
            cmbMaster = New System.Data.OleDb.OleDbCommandBuilder(daMaster)
            daMaster.Fill(dsMast)

        Else

            ' The SQL Server path mirrors the OleDb one with SqlClient types and keeps its
            ' connection in cnSQL.
            cnSQL = New System.Data.SqlClient.SqlConnection(mstrConn)
            daMasterSQL = New System.Data.SqlClient.SqlDataAdapter(strSQL, cnSQL)
            cmbMasterSQL = New System.Data.SqlClient.SqlCommandBuilder(daMasterSQL)
            daMasterSQL.Fill(dsMast)

        End If

        If dsMast.Tables.Count > 0 Then
            If bNewItem Then
                drNewMast = dsMast.Tables(0).NewRow
                ' The added row becomes Rows(0) because the 1=0 query returned none; for an
                ' update, Rows(0) is the fetched row.
                dsMast.Tables(0).Rows.Add(drNewMast)
            End If
            ' For an update whose id does not exist there are no rows. Nothing is written, no
            ' audit entry is made and False is returned.
            If dsMast.Tables(0).Rows.Count > 0 Then
                With dsMast.Tables(0).Rows(0)
                    If mbAccessDatabase Then
                        ' These assignments change the object's own fields. After saving on
                        ' Access, an empty notes or address therefore reads back as a single space
                        ' until the next Retrieve trims it.
                        If mstrPersonNotes = "" Then mstrPersonNotes = " "
                        If mstrPersonAddress = "" Then mstrPersonAddress = " "
                    End If
                    .Item("mntPersonSurname") = mstrPersonSurname
                    .Item("mntPersonForenames") = mstrPersonForenames
                    .Item("mntPersonReportInitials") = mstrPersonReportInitials
                    .Item("mntPersonTitle") = mstrPersonTitle
                    .Item("mntPersonAddress") = mstrPersonAddress
                    .Item("mntPersonCompany") = mstrPersonCompany
                    .Item("mntPersonDepartment") = mstrPersonDepartment
                    .Item("mntPersonEmail") = mstrPersonEmail
                    .Item("mntPersonExternal") = mbPersonExternal
                    .Item("mntPersonFax") = mstrPersonFax
                    .Item("mntPersonJobTitle") = mstrPersonJobTitle
                    .Item("mntPersonManagement") = mbPersonManagement
                    .Item("mntPersonMobile") = mstrPersonMobile
                    .Item("mntPersonNotes") = mstrPersonNotes
                    .Item("mntPersonRetired") = mbPersonRetired
                    .Item("mntPersonTelHome") = mstrPersonTelHome
                    .Item("mntPersonTelOffice") = mstrPersonTelOffice
                    .Item("mntPersonInternalRate") = mdecPersonInternalRate

                    ' The row gets the server's time at the moment of saving;
                    ' mdatPersonModifiedDate itself is not written.
                    .Item("mntPersonModifiedDate") = ServerDateTime()
                    .Item("mntPersonModifiedBy") = mintPersonModifiedBy
                End With
                If mbAccessDatabase = True Then
                    If bNewItem Then
                        ' The handler is attached only for inserts, and before Update runs, so
                        ' OnRowUpdatedOleDBMainKey sees the inserted row. The new mntPersonId is
                        ' read from that row afterwards.
                        AddHandler daMaster.RowUpdated, New System.Data.OleDb.OleDbRowUpdatedEventHandler(AddressOf OnRowUpdatedOleDBMainKey)
                    End If
                    ' Update sends an INSERT for an added row and an UPDATE for a modified one,
                    ' based on each row's state.
                    daMaster.Update(dsMast)
                    cnOleDB.Close()
                    daMaster.Dispose()
                    daMaster = Nothing
                Else
                    If bNewItem Then
                        AddHandler daMasterSQL.RowUpdated, New System.Data.SqlClient.SqlRowUpdatedEventHandler(AddressOf OnRowUpdatedSQLMainKey)
                    End If
                    daMasterSQL.Update(dsMast)
                    cnSQL.Close()
                    daMasterSQL.Dispose()
                    daMasterSQL = Nothing
                End If

                If bNewItem Then
                    ' The generated id is copied into PersonId, and into intRefNumber so the audit
                    ' entry below names the new row. The caller's own argument is unchanged
                    ' because it is passed ByVal.
                    mintPersonId = dsMast.Tables(0).Rows(0).Item("mntPersonId")
                    intRefNumber = mintPersonId


                End If

                bDataUpdated = True

            End If
        End If

        dsMast.Dispose()
        dsMast = Nothing

        strLogDescription = IIf(bNewItem, _
            "New Person item created", _
            "Person item details updaded")
        strLogAction = IIf(bNewItem, "A", "U")


        ' The audit entry is written only after a successful save, with A for an insert or U for
        ' an update, and with mintPersonModifiedBy as the user.
        If bDataUpdated Then
            UpdateAuditTrail("MNT", intRefNumber, 0, 0, "mntPersonnel", strLogAction, strLogDescription, mintPersonModifiedBy)
        End If

        Return bDataUpdated

' An error in the audit call also lands here, so False can be returned after the row was already
' saved.
ErrLabel:
        bDataUpdated = False
        ExceptionHandler()
        Return bDataUpdated

    End Function

End Class
