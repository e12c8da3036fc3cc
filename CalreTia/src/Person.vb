' Loads and saves one person row of the mntPersonnel table, against Access through OleDb or SQL
' Server through SqlClient as SETTINGS.IsAccessDb selects. Retrieve copies the row into the
' private fields, the properties expose them, Clear resets them for a fresh record, and Update
' writes them back through a command-built data adapter, inserting or updating, then logs an MNT
' audit entry. A new person is made by filling the fields and calling Update with ID 0 and
' bNewItem True. Database settings come from SETTINGS, which the two-argument constructor sets up.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Public Class Person

    ''' <summary>
    ''' Sets nothing; later calls use whatever SETTINGS already holds.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>The form the main program uses: names the database for this and later calls, which all read SETTINGS.</summary>
    Public Sub New(ByVal bAccessDatabase As Boolean, ByVal strConn As String)
        Setup.UseDatabase(bAccessDatabase, strConn)
    End Sub
    Private dsPerson As DataSet
    ''' <summary>
    ''' Key of the loaded row; Update on an existing row uses its intRefNumber argument instead, and
    ''' an insert sets this field from the new row.
    ''' </summary>
    Private mintPersonId As Integer
    Private mstrPersonSurname As String
    Private mstrPersonForenames As String
    Private mstrPersonReportInitials As String
    Private mstrPersonTitle As String
    Private mstrPersonNotes As String
    ''' <summary>
    ''' Under Access, Update stores an empty address as one space and leaves this field holding it;
    ''' Retrieve trims it back to empty.
    ''' </summary>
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
    ''' The three flags are read as True only when the column's text is 1, and written back as
    ''' Boolean values.
    ''' </summary>
    Private mbPersonExternal As Boolean
    Private mbPersonManagement As Boolean
    Private mbPersonRetired As Boolean
    ''' <summary>
    ''' Retrieve stores 0 here when the column is null or not numeric.
    ''' </summary>
    Private mdecPersonInternalRate As Decimal
    ''' <summary>
    ''' Set by Retrieve or Clear; Update stamps the row with the server time but does not change
    ''' this field.
    ''' </summary>
    Private mdatPersonModifiedDate As Date
    ''' <summary>
    ''' Written to mntPersonModifiedBy and passed to the audit trail as the acting user.
    ''' </summary>
    Private mintPersonModifiedBy As Integer


    Public Property PersonId() As Integer
        Get
            PersonId = mintPersonId
        End Get
        Set(ByVal Value As Integer)
            mintPersonId = Value
        End Set
    End Property

    Public Property PersonSurname() As String
        Get
            PersonSurname = mstrPersonSurname
        End Get
        Set(ByVal Value As String)
            mstrPersonSurname = Value
        End Set
    End Property

    Public Property PersonReportInitials() As String
        Get
            PersonReportInitials = mstrPersonReportInitials
        End Get
        Set(ByVal Value As String)
            mstrPersonReportInitials = Value
        End Set
    End Property

    Public Property PersonForenames() As String
        Get
            PersonForenames = mstrPersonForenames
        End Get
        Set(ByVal Value As String)
            mstrPersonForenames = Value
        End Set
    End Property

    Public Property PersonTitle() As String
        Get
            PersonTitle = mstrPersonTitle
        End Get
        Set(ByVal Value As String)
            mstrPersonTitle = Value
        End Set
    End Property

    Public Property PersonNotes() As String
        Get
            PersonNotes = mstrPersonNotes
        End Get
        Set(ByVal Value As String)
            mstrPersonNotes = Value
        End Set
    End Property

    Public Property PersonAddress() As String
        Get
            PersonAddress = mstrPersonAddress
        End Get
        Set(ByVal Value As String)
            mstrPersonAddress = Value
        End Set
    End Property

    Public Property PersonTelOffice() As String
        Get
            PersonTelOffice = mstrPersonTelOffice
        End Get
        Set(ByVal Value As String)
            mstrPersonTelOffice = Value
        End Set
    End Property

    Public Property PersonTelHome() As String
        Get
            PersonTelHome = mstrPersonTelHome
        End Get
        Set(ByVal Value As String)
            mstrPersonTelHome = Value
        End Set
    End Property

    Public Property PersonFax() As String
        Get
            PersonFax = mstrPersonFax
        End Get
        Set(ByVal Value As String)
            mstrPersonFax = Value
        End Set
    End Property

    Public Property PersonMobile() As String
        Get
            PersonMobile = mstrPersonMobile
        End Get
        Set(ByVal Value As String)
            mstrPersonMobile = Value
        End Set
    End Property

    Public Property PersonEmail() As String
        Get
            PersonEmail = mstrPersonEmail
        End Get
        Set(ByVal Value As String)
            mstrPersonEmail = Value
        End Set
    End Property

    Public Property PersonCompany() As String
        Get
            PersonCompany = mstrPersonCompany
        End Get
        Set(ByVal Value As String)
            mstrPersonCompany = Value
        End Set
    End Property

    Public Property PersonDepartment() As String
        Get
            PersonDepartment = mstrPersonDepartment
        End Get
        Set(ByVal Value As String)
            mstrPersonDepartment = Value
        End Set
    End Property

    Public Property PersonJobTitle() As String
        Get
            PersonJobTitle = mstrPersonJobTitle
        End Get
        Set(ByVal Value As String)
            mstrPersonJobTitle = Value
        End Set
    End Property

    Public Property PersonExternal() As Boolean
        Get
            PersonExternal = mbPersonExternal
        End Get
        Set(ByVal Value As Boolean)
            mbPersonExternal = Value
        End Set
    End Property

    Public Property PersonManagement() As Boolean
        Get
            PersonManagement = mbPersonManagement
        End Get
        Set(ByVal Value As Boolean)
            mbPersonManagement = Value
        End Set
    End Property

    Public Property PersonRetired() As Boolean
        Get
            PersonRetired = mbPersonRetired
        End Get
        Set(ByVal Value As Boolean)
            mbPersonRetired = Value
        End Set
    End Property

    Public Property PersonInternalRate() As Decimal
        Get
            PersonInternalRate = mdecPersonInternalRate
        End Get
        Set(ByVal Value As Decimal)
            mdecPersonInternalRate = Value
        End Set
    End Property

    Public Property PersonModifiedDate() As Date
        Get
            PersonModifiedDate = mdatPersonModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatPersonModifiedDate = Value
        End Set
    End Property

    Public Property PersonModifiedBy() As Integer
        Get
            PersonModifiedBy = mintPersonModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintPersonModifiedBy = Value
        End Set
    End Property

#Region "Retrieve"

    ''' <summary>
    ''' Loads the person with the given ID into the fields; returns True when a row was found, False
    ''' when none matched or an error was trapped.
    ''' </summary>
    Public Function Retrieve(ByVal intRefNumber As Integer, Optional ByVal bRetrieveChildren As Boolean = False) As Boolean

        ' Errors jump to ErrorTrap, which returns False after ExceptionHandler; fields already
        ' copied keep their new values.
        On Error GoTo ErrorTrap
        ' This local DataSet hides the class field of the same name for the whole method.
        Dim dsPerson As New DataSet
        Dim strSQL As String
        Retrieve = False

        ' Retrieve the details of the requested item
        strSQL = "SELECT * " & _
                    "FROM mntPersonnel WHERE mntPersonId = " & intRefNumber
        ' No table name is given, so the rows are read from Tables(0) below rather than by name.
        RetrieveDataSet(dsPerson, strSQL, "")

        If dsPerson.Tables.Count > 0 Then
            ' Only the first row is read; with none the fields stay as they were.
            If dsPerson.Tables(0).Rows.Count > 0 Then
                With dsPerson.Tables(0).Rows(0)

                    ' Main section
                    mintPersonId = .Item("mntPersonId")
                    mstrPersonSurname = .Item("mntPersonSurname").ToString
                    mstrPersonForenames = .Item("mntPersonForenames").ToString
                    mstrPersonReportInitials = .Item("mntPersonReportInitials").ToString
                    mstrPersonTitle = .Item("mntPersonTitle").ToString

                    ' Trim strips the single space Update stores for an empty address or notes
                    ' under Access, so an empty value comes back empty: " " becomes "".
                    mstrPersonAddress = Trim(.Item("mntPersonAddress").ToString)
                    mstrPersonCompany = .Item("mntPersonCompany").ToString
                    mstrPersonDepartment = .Item("mntPersonDepartment").ToString
                    mstrPersonEmail = .Item("mntPersonEmail").ToString
                    ' Compared as text: a stored 1 gives True, while 0 or null, which becomes
                    ' empty text, gives False.
                    mbPersonExternal = IIf(.Item("mntPersonExternal").ToString = "1", True, False)
                    mstrPersonFax = .Item("mntPersonFax").ToString
                    mstrPersonJobTitle = .Item("mntPersonJobTitle").ToString
                    mbPersonManagement = IIf(.Item("mntPersonManagement").ToString = "1", True, False)
                    mstrPersonMobile = .Item("mntPersonMobile").ToString
                    mstrPersonNotes = Trim(.Item("mntPersonNotes").ToString)
                    mbPersonRetired = IIf(.Item("mntPersonRetired").ToString = "1", True, False)
                    mstrPersonTelHome = .Item("mntPersonTelHome").ToString
                    mstrPersonTelOffice = .Item("mntPersonTelOffice").ToString
                    ' Null becomes empty text, fails IsNumeric and gives 0; a stored 12.50 gives
                    ' 12.50.
                    mdecPersonInternalRate = IIf(IsNumeric(.Item("mntPersonInternalRate").ToString), .Item("mntPersonInternalRate").ToString, 0)
                    ' Text that is not a date gives Nothing, the Date default of 1 January of year
                    ' 1.
                    mdatPersonModifiedDate = IIf(IsDate(.Item("mntPersonModifiedDate").ToString), .Item("mntPersonModifiedDate").ToString, Nothing)
                    mintPersonModifiedBy = IIf(IsNumeric(.Item("mntPersonModifiedBy").ToString), .Item("mntPersonModifiedBy").ToString, 0)

                End With
                Retrieve = True
            End If
        End If
        dsPerson.Dispose()
        dsPerson = Nothing
        Exit Function

ErrorTrap:
        Retrieve = False
        ExceptionHandler()
    End Function
#End Region

    ''' <summary>
    ''' Resets every field to empty, False or 0 so a following Update(0, True) inserts a blank
    ''' record, and always returns True. The modified date takes the local clock, though Update
    ''' stamps the row with server time.
    ''' </summary>
    Public Function Clear() As Boolean
        Clear = True

        mintPersonId = 0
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
        mdecPersonInternalRate = 0
        mdatPersonModifiedDate = Date.Now
        mintPersonModifiedBy = 0

    End Function

#Region "UPDATE"

    ''' <summary>
    ''' Saves the fields and returns True on success: with bNewItem a row is inserted and PersonId
    ''' set to its new key, otherwise the row with intRefNumber is updated. Returns False for ID 0
    ''' without bNewItem, when no row matches, or on any trapped error.
    ''' </summary>
    Public Function Update(ByVal intRefNumber As Integer, Optional ByVal bNewItem As Boolean = False) As Boolean

        On Error GoTo ErrorTrap
        Dim dcCommandBuilder As OleDbCommandBuilder
        Dim scSCommandBuilder As SqlCommandBuilder
        Dim dsPerson As New DataSet
        Dim drRow As DataRow
        Dim strSQL As String
        Dim strAuditDetail As String
        Dim strAuditType As String
        Dim oleDbConn As OleDbConnection
        Dim sqlConn As SqlConnection
        Dim oleDbAdap As OleDbDataAdapter
        Dim sqlAdap As SqlDataAdapter
        Update = False

        ' Refreshes SETTINGS.ServerDateTime, used for the row stamp and the audit time.
        RetrieveCurrentServerDateTime()

        If intRefNumber = 0 And Not bNewItem Then
            Exit Function
        End If

        ' 1=0 returns no rows but the full column set, which NewRow needs and from which the
        ' builder derives the INSERT.
        If bNewItem Then
            strSQL = "SELECT * FROM mntPersonnel WHERE 1=0"
        Else
            strSQL = "SELECT * FROM mntPersonnel WHERE mntPersonId = " & intRefNumber.ToString
        End If

        If SETTINGS.IsAccessDb Then
            oleDbConn = New OleDbConnection(SETTINGS.DbConnStr)
            oleDbAdap = New OleDbDataAdapter(strSQL, oleDbConn)
            ' The command builder must exist on the adapter before Update, which uses it to
            ' generate the INSERT or UPDATE; Fill without a table name creates a table named
            ' Table, the name Update(dsPerson) looks for later.
            dcCommandBuilder = New OleDbCommandBuilder(oleDbAdap)
            oleDbAdap.Fill(dsPerson)
        Else
            sqlConn = New SqlConnection(SETTINGS.DbConnStr)
            sqlAdap = New SqlDataAdapter(strSQL, sqlConn)
            scSCommandBuilder = New SqlCommandBuilder(sqlAdap)
            sqlAdap.Fill(dsPerson)
        End If


        If dsPerson.Tables.Count > 0 Then
            'There should either be no records, in which case we  create
            'a new one or 1, in which case we update the current item
            If bNewItem Then
                drRow = dsPerson.Tables(0).NewRow
                dsPerson.Tables(0).Rows.Add(drRow)
            End If

            If dsPerson.Tables(0).Rows.Count > 0 Then
                With dsPerson.Tables(0).Rows(0)
                    ' Under Access an empty notes or address value is replaced by one space before
                    ' being stored, which also changes the fields themselves.
                    If SETTINGS.IsAccessDb Then
                        If mstrPersonNotes = "" Then
                            mstrPersonNotes = " "
                        End If
                        If mstrPersonAddress = "" Then
                            mstrPersonAddress = " "
                        End If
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
                    ' Server time fetched at the start, not the local clock.
                    .Item("mntPersonModifiedDate") = SETTINGS.ServerDateTime
                    .Item("mntPersonModifiedBy") = mintPersonModifiedBy

                End With

                ' For inserts a RowUpdated handler is attached, raised by the adapter after it
                ' sends the row; the key is read back from the row below.
                If SETTINGS.IsAccessDb Then
                    If bNewItem Then
                        AddHandler oleDbAdap.RowUpdated, AddressOf OnRowUpdatedOleDBMainKey
                    End If
                    oleDbAdap.Update(dsPerson)
                    oleDbConn.Close()
                    oleDbAdap.Dispose()
                    oleDbAdap = Nothing
                Else
                    If bNewItem Then
                        AddHandler sqlAdap.RowUpdated, AddressOf OnRowUpdatedSQLMainKey
                    End If
                    sqlAdap.Update(dsPerson)
                    sqlConn.Close()
                    sqlAdap.Dispose()
                    sqlAdap = Nothing
                End If

                ' intRefNumber takes the new key so the audit entry names the new person instead
                ' of 0.
                If bNewItem Then
                    mintPersonId = dsPerson.Tables(0).Rows(0).Item("mntPersonId")
                    intRefNumber = mintPersonId
                End If
                Update = True
            End If
        End If
        ' The DataSet is released before the audit, which needs only the ID and field values.
        dsPerson.Dispose()
        dsPerson = Nothing

        ' A marks a creation and U a change; the entry is written only on success and timed with
        ' the server time.
        strAuditDetail = IIf(bNewItem, "New Person item created", "Person item details updaded")
        strAuditType = IIf(bNewItem, "A", "U")
        If Update Then UpdateAuditTrail("MNT", intRefNumber, 0, 0, "mntPersonnel", strAuditType, strAuditDetail, SETTINGS.ServerDateTime, mintPersonModifiedBy)
        Exit Function

ErrorTrap:
        Update = False
        ExceptionHandler()
    End Function
#End Region

End Class
