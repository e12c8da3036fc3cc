''' <summary>
''' Runs the program's database reads and writes against either an Access database through OleDb or
''' SQL Server through SqlClient. Each call picks the provider from SETTINGS.IsAccessDb and connects
''' with SETTINGS.DbConnStr, and the parameterised constructor sets both through Setup before any
''' other call. Each public method traps errors with On Error, reports them through ExceptionHandler
''' and returns False or an empty string rather than throwing. A successful path returns before it
''' reaches its handler label.
''' </summary>
Public Class DataHandler

	Public Sub New()
	End Sub

	''' <summary>The form the main program uses: names the database for this and later calls, which all read SETTINGS.</summary>
	Public Sub New(ByVal bAccessDatabase As Boolean, ByVal strConn As String)
		Setup.UseDatabase(bAccessDatabase, strConn)
	End Sub

	''' <summary>
	''' Fills objDS from strSQL and returns True. A Nothing argument is replaced with a new DataSet
	''' that the caller receives through ByRef, while an existing one is filled in place. The
	''' adapter is given only a connection string, so Fill opens and closes its own connection.
	''' </summary>
	Public Function GetDataSet(ByRef objDS As DataSet, ByVal strSQL As String) As Boolean
		On Error GoTo ErrorHandler

		If objDS Is Nothing Then
			objDS = New DataSet
		End If

		If SETTINGS.IsAccessDb Then
			Dim objAdapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(strSQL, SETTINGS.DbConnStr)
			Dim objBuilder As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(objAdapter)
			objAdapter.Fill(objDS)
			objAdapter.Dispose()
			objAdapter = Nothing
		Else
			Dim objAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(strSQL, SETTINGS.DbConnStr)
			Dim objBuilder As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(objAdapter)
			objAdapter.Fill(objDS)
			objAdapter.Dispose()
			objAdapter = Nothing
		End If

		Return True

ErrorHandler:
		GetDataSet = False
		ExceptionHandler()
	End Function

	''' <summary>
	''' Returns the first column of the first row whose key equals strPrimaryKey, as text, or an
	''' empty string when no row matches or any step fails. Access databases are handed to
	''' GetDatabaseFieldAccess, whose errors also land in this method's handler because that handler
	''' is active during the call.
	''' </summary>
	Public Function GetDatabaseField(ByVal strTableName As String, ByVal strFieldName As String, ByVal strPrimaryKey As String) As String
		Dim strSQL As String = ""
		Dim strPrimaryKeyField As String

		On Error GoTo ExceptionHandler
		If SETTINGS.IsAccessDb Then
			Return GetDatabaseFieldAccess(strTableName, strFieldName, strPrimaryKey)
		End If

		' Maps each supported table to its key column; only these four tables are covered.
		Select Case strTableName
			Case "prgProgramme" : strPrimaryKeyField = "prgProgrammeId"
			Case "orgOrganisation" : strPrimaryKeyField = "orgOrganisationId"
			Case "prjProject" : strPrimaryKeyField = "prjProjectId"
			Case "mntPersonnel" : strPrimaryKeyField = "mntPersonId"
		End Select

		Dim objQuote As New SqlClient.SqlCommandBuilder
		' QuoteIdentifier brackets the names, so table prjProject and field Title give SELECT
		' [Title] FROM [prjProject] WHERE prjProjectId = @PrimaryKey.
		Dim strSQLString As String = "SELECT " & objQuote.QuoteIdentifier(strFieldName) & " FROM " & objQuote.QuoteIdentifier(strTableName) & " WHERE " & _
		  strPrimaryKeyField & " = @PrimaryKey"
		Dim objAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(strSQLString, SETTINGS.DbConnStr)
		' A Nothing key is sent as an empty string, so AddWithValue always receives a String.
		objAdapter.SelectCommand.Parameters.AddWithValue("@PrimaryKey", If(strPrimaryKey, ""))
		Dim objDS As New DataSet
		Dim objDatarow As DataRow

		objAdapter.Fill(objDS)

		If objDS.Tables(0).Rows.Count > 0 Then
			objDatarow = objDS.Tables(0).Rows(0)
			strSQL = objDatarow.Item(0).ToString
		End If

		Return strSQL

ExceptionHandler:
		GetDatabaseField = ""
		ExceptionHandler()
	End Function

	Private Function GetDatabaseFieldAccess(ByVal strTableName As String, ByVal strFieldName As String, ByVal strPrimaryKey As String) As String
		Dim strSQL As String = ""
		Dim strPrimaryKeyField As String = ""

		Select Case strTableName
			Case "prgProgramme" : strPrimaryKeyField = "prgProgrammeId"
			Case "orgOrganisation" : strPrimaryKeyField = "orgOrganisationId"
			Case "prjProject" : strPrimaryKeyField = "prjProjectId"
			Case "mntPersonnel" : strPrimaryKeyField = "mntPersonId"
		End Select

		Dim objQuote As New OleDb.OleDbCommandBuilder
		' This builder has no connection from which to learn quote characters, so square brackets
		' are set explicitly before QuoteIdentifier is called.
		objQuote.QuotePrefix = "["
		objQuote.QuoteSuffix = "]"
		Dim strSQLString As String = "SELECT " & objQuote.QuoteIdentifier(strFieldName) & " FROM " & objQuote.QuoteIdentifier(strTableName) & " WHERE " & _
		  strPrimaryKeyField & " = ?"
		Dim adoCN As New OleDb.OleDbConnection(SETTINGS.DbConnStr)
		Dim adoDA As New OleDb.OleDbDataAdapter(strSQLString, adoCN)
		adoDA.SelectCommand.Parameters.AddWithValue("@PrimaryKey", If(strPrimaryKey, ""))
		Dim adoDS As New DataSet
		Dim adoDR As DataRow

		adoDA.Fill(adoDS)

		If adoDS.Tables(0).Rows.Count > 0 Then
			adoDR = adoDS.Tables(0).Rows(0)
			strSQL = adoDR.Item(0).ToString
		End If

		Return strSQL

	End Function

	''' <summary>
	''' Fills objDT from strSQL and returns True, creating the table when objDT is Nothing. An empty
	''' query returns Nothing, which this Boolean function yields as False, before objDT is touched.
	''' </summary>
	Public Function GetDataTableGeneral(ByRef objDT As DataTable, ByVal strSQL As String) As Boolean
		On Error GoTo ErrorHandler

		If strSQL = "" Then Return Nothing
		If objDT Is Nothing Then
			objDT = New DataTable
		End If

		If SETTINGS.IsAccessDb Then
			Dim objconn As OleDb.OleDbConnection = New OleDb.OleDbConnection(SETTINGS.DbConnStr)
			Dim objAdapter As OleDb.OleDbDataAdapter = New OleDb.OleDbDataAdapter(strSQL, objconn)
			Dim objBuilder As OleDb.OleDbCommandBuilder = New OleDb.OleDbCommandBuilder(objAdapter)
			objAdapter.Fill(objDT)
			objconn.Close()
			objAdapter.Dispose()
			objAdapter = Nothing
		Else
			Dim objconn As SqlClient.SqlConnection = New SqlClient.SqlConnection(SETTINGS.DbConnStr)
			Dim objAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(strSQL, objconn)
			Dim objBuilder As SqlClient.SqlCommandBuilder = New SqlClient.SqlCommandBuilder(objAdapter)
			objAdapter.Fill(objDT)
			objconn.Close()
			objAdapter.Dispose()
			objAdapter = Nothing
		End If

		Return True
ErrorHandler:
		GetDataTableGeneral = False
		ExceptionHandler()
	End Function
	''' <summary>
	''' Sets one column of mntConfiguration to strValue, sent as a parameter, then records the
	''' change in the audit trail stamped with SETTINGS.ServerDateTime. True means the statement
	''' ran.
	''' </summary>
	Public Function UpdateDatabaseField(ByVal strTableName As String, ByVal strFieldName As String, ByVal strPrimaryKey As String, ByVal strValue As String) As Boolean
		Dim strSQL_W As String
		Dim strActionText As String
		Dim objOpenConn As IDbConnection = Nothing

		On Error GoTo ErrorHandler
		UpdateDatabaseField = False

		Select Case strTableName
			Case "mntConfiguration"
				' The statement has no WHERE clause, so every row of mntConfiguration receives the
				' value.
				strSQL_W = "UPDATE " & strTableName & " SET " & strFieldName & "= @Value"
				strActionText = strFieldName & " updated"
		End Select

		If SETTINGS.IsAccessDb Then
			Dim objConn As New OleDb.OleDbConnection(SETTINGS.DbConnStr)
			objConn.Open()
			' Kept so the error handler can close a connection that was opened before a failure.
			objOpenConn = objConn

			Dim objCmd As New OleDb.OleDbCommand(strSQL_W, objConn)
			objCmd.Parameters.AddWithValue("@Value", If(strValue, ""))
			objCmd.ExecuteScalar()
			objConn.Close()
		Else
			Dim objConn As New SqlClient.SqlConnection(SETTINGS.DbConnStr)
			objConn.Open()
			objOpenConn = objConn

			Dim objCmd As New SqlClient.SqlCommand(strSQL_W, objConn)
			objCmd.Parameters.AddWithValue("@Value", If(strValue, ""))
			objCmd.ExecuteScalar()
			objConn.Close()
		End If

		UpdateDatabaseField = True
		UpdateAuditTrail("MNT", 0, 0, 0, "mntConfiguration", "U", strActionText, SETTINGS.ServerDateTime, 1)
		Exit Function

ErrorHandler:
		UpdateDatabaseField = False
		If objOpenConn IsNot Nothing Then objOpenConn.Close()
		ExceptionHandler()
	End Function
	''' <summary>
	''' Executes strSQL as one non-query command on a freshly opened connection and returns True on
	''' success. On failure it closes that connection, reports the error and returns False.
	''' </summary>
	Public Function ExecuteSqlScript(ByVal strSQL As String) As Boolean
		On Error GoTo ErrorHandler

		ExecuteSqlScript = False
		Dim objOpenConn As IDbConnection = Nothing

		If SETTINGS.IsAccessDb Then
			Dim objConn As New OleDb.OleDbConnection(SETTINGS.DbConnStr)
			objConn.Open()
			objOpenConn = objConn

			Dim objCmd As New OleDb.OleDbCommand(strSQL, objConn)
			objCmd.ExecuteNonQuery()
			objConn.Close()
		Else
			Dim objConn As New SqlClient.SqlConnection(SETTINGS.DbConnStr)
			objConn.Open()
			objOpenConn = objConn

			Dim objCmd As New SqlClient.SqlCommand(strSQL, objConn)
			objCmd.ExecuteNonQuery()
			objConn.Close()
		End If

		Return True

ErrorHandler:
		ExecuteSqlScript = False
		If objOpenConn IsNot Nothing Then objOpenConn.Close()
		ExceptionHandler()
	End Function

End Class
