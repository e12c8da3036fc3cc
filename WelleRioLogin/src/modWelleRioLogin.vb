Option Explicit On

Imports System.Xml
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Collections.Specialized
Imports System.Net
Imports System.IO
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates


Imports AltaVik
Imports System.Diagnostics

''' <summary>
''' Acts as the startup module of a login launcher. Main reads database settings from an XML file
''' beside the executable and fills the module-level fields with connection, mail and activation
''' values. It shows an activation dialog when needed, then the login form, checks the entered user
''' against the mntUser table, and starts the target executable with the user id and password on its
''' command line. Every database helper branches on mbAccessDatabase, using OleDb for Access and
''' SqlClient otherwise, and builds its connection from mstrConn, so PopulateConfigParameters must
''' run before any query. The forms exchange data with this module through its public fields.
''' </summary>
Module modWelleRioLogin


	''' <summary>
	''' Set only by CheckDatabaseUserTable when the password matches, so Main treats an empty value
	''' after the check as a failed login.
	''' </summary>
	Public mstrUserId As String = ""
	''' <summary>
	''' May be prefilled from the preferences file; Main reads it again after the login dialog
	''' closes and stops when it is empty.
	''' </summary>
	Public mstrUserName As String = ""
	Public mstrPassword As String = ""
	''' <summary>
	''' True only when the configuration's DatabaseType text is exactly "Access"; it chooses OleDb
	''' or SqlClient in every database helper.
	''' </summary>
	Public mbAccessDatabase As Boolean
	Public mbXMLData As Boolean
	Public mstrDatabasePath As String
	''' <summary>
	''' Holds the bare program name until Main turns it into a full executable path just before
	''' Shell, so CheckAppDuplication still sees the plain name.
	''' </summary>
	Public mstrApplication As String = "Lornero WelleRio"
	Public mstrMessageCaption As String = "WelleRio Login"
	Public mstrApplicationPath As String = ""
	''' <summary>
	''' Copy of the connection text as read from the configuration, kept so SaveNewConfigParameters
	''' can write back the Access provider part rather than the expanded mstrConn.
	''' </summary>
	Public mstrDatabaseProvider As String = ""
	Public mstrDatabasePassword As String = ""
	''' <summary>
	''' Full connection string; for Access it is assembled from provider text, data source and an
	''' optional password in PopulateConfigParameters.
	''' </summary>
	Public mstrConn As String = ""
	Public mbMailAuth As Boolean = False
	Public mbMailSSL As Boolean = False
	Public mstrMailUser As String = ""
	Public mstrMailPWD As String = ""
	Public mstrMailServer As String = ""
	Public mstrMailTo As String = ""
	''' <summary>
	''' Loaded from the 'Activated' row of mntParams; 0 means not activated.
	''' </summary>
	Public mnActivated As Integer = 0
	''' <summary>
	''' Steps run in a fixed order: configuration and mail settings, activation, login dialog,
	''' duplicate-process check, user check, then launch; any failure ends the sub without
	''' launching.
	''' </summary>
	Sub Main()

		Dim frmWelleRioLoginForm As New frmWelleRioLogin

		If Not PopulateConfigParameters() Then

			Exit Sub

		End If

		' The dialog is shown only while the stored flag is 0; the flag is tested again
		' afterwards, so startup continues only if the dialog changed mnActivated.
		If mnActivated = 0 Then
			Dim frmMinITActivateForm As New frmMinITActivate
			frmMinITActivateForm.ShowDialog()

		End If

		If mnActivated = 0 Then Exit Sub

		' Prefills the login box with the name taken from the preferences file.
		If mstrUserName <> "" Then
			frmWelleRioLoginForm.txtUsername.Text = mstrUserName
		End If

		frmWelleRioLoginForm.ShowDialog()
		frmWelleRioLoginForm.Dispose()
		frmWelleRioLoginForm = Nothing

		' An empty name after the dialog means the user left without logging in.
		If mstrUserName = "" Then Exit Sub

		If Not CheckAppDuplication Then Exit Sub

		'If we return from AuthenticateUser with no UserId then the login was unsuccessful
		If Not CheckUserTable Or mstrUserId = "" Then

			Exit Sub

		End If

		'User has been authenticated so proceed to launch the application

		mstrApplication = mstrApplicationPath & mstrApplication & ".exe"

		' Shell throws when the path does not resolve to a runnable file; that is caught and
		' reported instead of ending the program.
		Try
			' Arguments take the form "/user=<id> /pwd=<password>" using the id from mntUser and
			' the password typed at login.
			Shell(mstrApplication & " " & "/user=" & mstrUserId & " /pwd=" & mstrPassword, vbNormalFocus)
		Catch
			MsgBox("Application incorrectly configured.", MsgBoxStyle.Critical, mstrMessageCaption)
		End Try

	End Sub

	''' <summary>
	''' Returns False and warns when any process with the target program's file name, minus
	''' extension, is already running.
	''' </summary>
	Private Function CheckAppDuplication() As Boolean
		'================================================================================================
		'Check if the application is already running
		'================================================================================================
		Dim sAppName As String
		Dim p() As Process

		sAppName = System.IO.Path.GetFileNameWithoutExtension(mstrApplication)

		p = Process.GetProcessesByName(sAppName)

		' Counts processes of the current user session and all others alike, so one running copy
		' anywhere on the PC blocks the launch.
		If p.Length > 0 Then
			CheckAppDuplication = False
			MsgBox("Application is already running on this PC." _
				& vbCrLf & vbCrLf _
				& "Check Windows Task Manager for details if required.", MsgBoxStyle.Exclamation, mstrMessageCaption)
		Else
			CheckAppDuplication = True
		End If
	End Function
	''' <summary>
	''' Indirection that keeps Main independent of how users are checked; currently always the
	''' database table.
	''' </summary>
	Private Function CheckUserTable() As Boolean

		CheckUserTable = CheckDatabaseUserTable()

	End Function

	''' <summary>
	''' On first use creates mntParams with default rows, then loads each row into the mail and
	''' activation fields by its name; returns False only when the select fails.
	''' </summary>
	Function PopulateMailSettings() As Boolean

		Dim rsMailSettings As DataSet
		Dim rowSingleMailSettings As DataRow
		Dim strSQL As String

		If Not ParamsTableExists("mntParams") Then

			' Access needs the COUNTER type for an auto-number key, while SQL Server uses
			' IDENTITY(1,1).
			If mbAccessDatabase Then
				ExecuteSqlScript("Create table mntParams (mntId COUNTER PRIMARY KEY , mntParamName text,mntParamValue text ) ")
			Else
				ExecuteSqlScript("Create table mntParams (mntId int  Identity (1,1) PRIMARY KEY , mntParamName varchar(500),mntParamValue varchar(500) ) ")
			End If
			' MailAuth, MailSSL and MailPWD are not seeded, so they keep their defaults of False
			' and an empty string; Activated is seeded as '0', so a new database always triggers
			' the activation dialog.
			ExecuteSqlScript("Insert into mntParams ( mntParamName, mntParamValue ) values ('MailTo', 'support@wellerio.example') ")
			ExecuteSqlScript("Insert into mntParams ( mntParamName, mntParamValue ) values ('MailServer', 'localhost') ")
			ExecuteSqlScript("Insert into mntParams ( mntParamName, mntParamValue ) values ('MailUser', 'wellerio@localhost') ")
			ExecuteSqlScript("Insert into mntParams ( mntParamName, mntParamValue ) values ('Activated', '0') ")

		End If

		' Construct and open the datasets for data entry

		strSQL = "SELECT * FROM mntParams "

		If Not GetDataSet(rsMailSettings, strSQL) Then
			MsgBox("Application cannot continue due to database connection problems.", MsgBoxStyle.Critical, mstrMessageCaption)
			PopulateMailSettings = False
		Else

			With rsMailSettings
				For Each rowSingleMailSettings In .Tables(0).Rows
					' Names not listed are ignored; if a name appears twice, the later row wins.
					Select Case rowSingleMailSettings.Item("mntParamName").ToString
						Case "MailAuth"
							' A stored value that converts to 1, such as "1" or "1.0", gives True;
							' any other number gives False.
							mbMailAuth = IIf(CDbl(rowSingleMailSettings.Item("mntParamValue").ToString) = 1, True, False)

						Case "MailSSL"
							mbMailSSL = IIf(CDbl(rowSingleMailSettings.Item("mntParamValue").ToString) = 1, True, False)

						Case "MailUser"
							mstrMailUser = rowSingleMailSettings.Item("mntParamValue").ToString

						Case "MailPWD"
							mstrMailPWD = rowSingleMailSettings.Item("mntParamValue").ToString

						Case "MailServer"
							mstrMailServer = rowSingleMailSettings.Item("mntParamValue").ToString

						Case "MailTo"
							mstrMailTo = rowSingleMailSettings.Item("mntParamValue").ToString

						Case "Activated"
							mnActivated = Convert.ToInt16(rowSingleMailSettings.Item("mntParamValue").ToString)

					End Select
				Next
			End With

			PopulateMailSettings = True

		End If


	End Function

	''' <summary>
	''' Looks up the name typed at login and returns True only for an enabled account whose stored
	''' password equals mstrPassword, setting mstrUserId as a side effect.
	''' </summary>
	Private Function CheckDatabaseUserTable() As Boolean

		Dim strSQL As String
		Dim strUserId As String
		Dim rsUser As DataSet
		Dim bNoMatch As Boolean
		Dim rowSingleUser As DataRow

		Dim strDisabled As String
		Dim strPassword As String

		bNoMatch = False

		CheckDatabaseUserTable = False

		' Construct and open the datasets for data entry

		strSQL = "SELECT * FROM mntUser " & "WHERE mntUserName = '" & mstrUserName.Replace("'", "''") & "'"

		If Not GetDataSet(rsUser, strSQL) Then
			MsgBox("Application cannot continue due to database connection problems.", MsgBoxStyle.Critical, mstrMessageCaption)
			CheckDatabaseUserTable = False

		Else

			With rsUser
				' Only the first matching row is examined when names repeat.
				If .Tables.Count > 0 AndAlso .Tables(0).Rows.Count > 0 Then
					rowSingleUser = rsUser.Tables(0).Rows(0)
					strUserId = rowSingleUser.Item("mntUserID").ToString
					strPassword = rowSingleUser.Item("mntUserPassword").ToString
					strDisabled = rowSingleUser.Item("mntUserDisabled").ToString

					' The disabled test comes before the password test, so a disabled account is
					' reported as such even with a wrong password.
					If strDisabled = "1" Then
						MsgBox("User account has been disabled.", MsgBoxStyle.Exclamation, mstrMessageCaption)
						CheckDatabaseUserTable = False
						Exit Function
					End If

					' Plain string comparison against the stored column value, so case and spacing
					' must match exactly.
					If strPassword = mstrPassword Then
						mstrUserId = strUserId
						CheckDatabaseUserTable = True
						Exit Function
					Else
						bNoMatch = True
						CheckDatabaseUserTable = False
					End If

				End If

			End With

			' bNoMatch separates a known user with a wrong password from a name with no row at
			' all.
			If bNoMatch Then
				MsgBox("Incorrect password details entered.", MsgBoxStyle.Exclamation, mstrMessageCaption)
			Else
				MsgBox("Unrecognised user details entered.", MsgBoxStyle.Exclamation, mstrMessageCaption)

			End If

			rsUser.Dispose()
			rsUser = Nothing

		End If


	End Function

	''' <summary>
	''' Reads WelleRioConfiguration.xml, builds mstrConn, asks for a SQL connection through the
	''' WelvoNex dialog when none is configured, then loads preferences and mail settings; False
	''' stops Main.
	''' </summary>
	Private Function PopulateConfigParameters() As Boolean

		Dim objXmlTextReader As XmlTextReader
		Dim strElementName As String
		Dim bDatabaseParams As Boolean
		Dim nRowCount As Integer = 1

		Dim frmConfigurationLoadForm As AltaVik.WelvoNex
		Dim objSqlConnectionData As AltaVik.SqlConnectionData
		Dim bFirstWrite As Boolean = False
		bDatabaseParams = False

		' Every file this module reads or writes is resolved against the executable's folder.
		mstrApplicationPath = Application.StartupPath & IO.Path.DirectorySeparatorChar
		'Either open welleRioConfiguration.xml or show the Database wizard

		Try
			' The file is opened only when Read is first called, so that Read sits inside the Try
			' to report a missing or unreadable file.
			objXmlTextReader = New XmlTextReader(mstrApplicationPath & "WelleRioConfiguration.xml")
			objXmlTextReader.Read()
		Catch
			MsgBox("Could not load the welleRio configuration file." & vbCrLf & "Unable to proceed with the application.", MsgBoxStyle.Exclamation, mstrMessageCaption)
			Return False
		End Try

		' Set the white space to no white space
		objXmlTextReader.WhitespaceHandling = WhitespaceHandling.None

		With objXmlTextReader
			Try
			' Works as a small state machine: each element name is remembered, and text nodes are
			' applied only while inside a DatabaseParameters element.
			Do While .Read()
				Select Case .NodeType
					Case XmlNodeType.Element
						Select Case .Name
							Case "NewDataSet"
							Case "DatabaseParameters"
								bDatabaseParams = True
							Case Else
								If .LineNumber <> 2 Then
									strElementName = .Name
								End If
						End Select

					Case XmlNodeType.Text
						If bDatabaseParams Then
							Select Case strElementName
								Case "DatabaseType"
									If .Value = "Access" Then
										mbAccessDatabase = True
									End If

								Case "DatabasePath"
									mstrDatabasePath = .Value

								Case "DatabaseConnection"
									mstrConn = .Value
									mstrDatabaseProvider = mstrConn ' Most of these will be 'SQLOLEDB and gets over the limit on char length in String mstrDatabaseProvider

								Case "DatabaseSecurity"
									mstrDatabasePassword = .Value


							End Select


						End If

					' Closing DatabaseParameters ends the section, so text in later elements with
					' the same names is ignored.
					Case XmlNodeType.EndElement

						Select Case .Name

							Case "NewDataSet"
							Case "DatabaseParameters"
								bDatabaseParams = False
						End Select

				End Select

			Loop
			Catch
				objXmlTextReader.Close()
				MsgBox("Could not load the welleRio configuration file." & vbCrLf & "Unable to proceed with the application.", MsgBoxStyle.Exclamation, mstrMessageCaption)
				Return False
			End Try

			If Not (objXmlTextReader Is Nothing) Then
				objXmlTextReader.Close()
			End If

			' Example: provider text "Provider=X" and path C:\db.mdb become "Provider=X;Data
			' source = C:\db.mdb;", with a trailing semicolon added first when missing.
			If mbAccessDatabase Then

				If mstrDatabasePath = "" Then

					' Access database -needs a path
					mstrDatabasePath = mstrApplicationPath & "Access\welleRio.mdb"

				End If

				If mstrConn = "" Then

					mstrConn = "Microsoft.Jet.OLEDB.4.0;"

				End If

				If Strings.Right(mstrConn, 1) <> ";" Then

					mstrConn = mstrConn & ";"

				End If

				mstrConn = mstrConn & "Data source = " & mstrDatabasePath & ";"

				If mstrDatabasePassword <> "" Then

					' The stored security value is passed through
					' modCryptography.GetDatabasePassword and the result is used as the Jet
					' database password.
					mstrDatabasePassword = modCryptography.GetDatabasePassword(mstrDatabasePassword)
					mstrConn = mstrConn & "Persist Security Info=False;" & "Jet OLEDB:Database Password=" & mstrDatabasePassword & ";"

				End If

			Else 'SQL
				' With no SQL connection configured, the WelvoNex dialog supplies one; a Nothing
				' result aborts startup, otherwise the string is written to the configuration file
				' so the next start skips the dialog.
				If mstrConn = "" Then
					frmConfigurationLoadForm = New AltaVik.WelvoNex("mntConfiguration", "mntDatabaseVersion")
					frmConfigurationLoadForm.ShowDialog()
					objSqlConnectionData = frmConfigurationLoadForm.CreateConnectionString

					If Not objSqlConnectionData Is Nothing Then
						mstrConn = objSqlConnectionData.ConnectionString
						SaveNewConfigParameters()
					Else
						Return False
					End If
				End If
			End If
		End With

		'===========================================================
		'   Read parameters from personal preference file
		'===========================================================

		PopulateConfigParameters = PopulatePersonalPreferences()

		' Mail settings are loaded last because they need mstrConn, and they set mnActivated,
		' which Main tests next.
		PopulateConfigParameters = PopulateMailSettings()

	End Function

	''' <summary>
	''' The in-memory flag takes the argument, while the stored Activated row is set to '1'.
	''' </summary>
	Public Sub UpdateActivateParam(ByVal nActivated As Integer)

		mnActivated = nActivated

		ExecuteSqlScript("update mntParams set mntParamValue='1' where mntParamName='Activated'")

	End Sub

	''' <summary>
	''' Access checks the OleDb column schema for the table name; SQL Server runs a select and
	''' treats any exception as a missing table.
	''' </summary>
	Private Function ParamsTableExists(ByVal sTableName As String) As Boolean
		'------------------------------------------------------------------------------------------------------------------------
		'This function checks for a specific Table existing in the database
		'------------------------------------------------------------------------------------------------------------------------
		Dim dt As DataTable
		ParamsTableExists = True

		If mbAccessDatabase Then
			Dim connection As New OleDbConnection(mstrConn)
			connection.Open()
			' The restriction array is catalog, schema, table, so the result has one row per
			' column of that table and zero rows when it does not exist.
			dt = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, sTableName})
			ParamsTableExists = Not (dt.Rows.Count = 0)
			connection.Close()
		Else
			Dim conn As New SqlConnection(mstrConn)
			conn.Open()
			Dim command As New SqlCommand("Select * from " & sTableName, conn)
			Try
				command.ExecuteNonQuery()
				ParamsTableExists = True
			Catch ex As Exception
				ParamsTableExists = False
			Finally
				conn.Close()
			End Try
		End If

	End Function

	''' <summary>
	''' Opens a fresh connection per statement; returns True on success, while any error jumps to
	''' the handler, which returns False and disposes the connection.
	''' </summary>
	Public Function ExecuteSqlScript(ByVal sSql As String) As Boolean

		Dim dbConActive As IDisposable = Nothing

		On Error GoTo ExecuteSqlScript_ERR

		If mbAccessDatabase Then

			Dim command As OleDbCommand
			Dim dbCon1 As New OleDbConnection(mstrConn)
			dbConActive = dbCon1

			dbCon1.Open()
			'================================
			command = New OleDbCommand(sSql, dbCon1)
			command.ExecuteNonQuery()
			'================================
			dbCon1.Close()

		Else

			Dim command As SqlCommand
			Dim dbCon1 As New SqlConnection(mstrConn)
			dbConActive = dbCon1
			dbCon1.Open()
			'================================
			command = New SqlCommand(sSql, dbCon1)
			command.ExecuteNonQuery()
			'================================
			dbCon1.Close()

		End If

		ExecuteSqlScript = True
		Exit Function

ExecuteSqlScript_ERR:
		ExecuteSqlScript = False
		If Not dbConActive Is Nothing Then dbConActive.Dispose()

	End Function
	''' <summary>
	''' Fills the caller's DataSet, creating it when Nothing; an empty SQL string returns False
	''' without touching objDS, and any failure also returns False.
	''' </summary>
	Public Function GetDataSet(ByRef objDS As DataSet, ByVal strSQL As String) As Boolean

		On Error GoTo GetDataSet_ERR

		If strSQL = "" Then

			Exit Function

		End If

		If objDS Is Nothing Then

			objDS = New DataSet

		End If

		'For access we need the update command and the XMLCreator does not handle that.
		If mbAccessDatabase Then

			Dim objDA As OleDbDataAdapter
			Dim objCB As OleDbCommandBuilder

			objDA = New OleDbDataAdapter(strSQL, mstrConn)

			objCB = New OleDbCommandBuilder(objDA)
			' Fill adds the result as a table, so a reused DataSet may already hold earlier tables
			' and callers read Tables(0).
			objDA.Fill(objDS)
			objDA.Dispose()
			objDA = Nothing

		Else

			Dim objDA As SqlDataAdapter
			Dim objCB As SqlCommandBuilder

			objDA = New SqlDataAdapter(strSQL, mstrConn)
			objCB = New SqlCommandBuilder(objDA)
			objDA.Fill(objDS)
			objDA.Dispose()
			objDA = Nothing

		End If

		GetDataSet = True
		Exit Function

GetDataSet_ERR:
		GetDataSet = False

	End Function

	''' <summary>
	''' Reads only Username inside UserParameters from WelleRioPreferences.xml; a missing file
	''' leaves the name unchanged and still returns True.
	''' </summary>
	Private Function PopulatePersonalPreferences() As Boolean

		Dim objXmlTextReader As XmlTextReader
		Dim strElementName As String
		Dim bGraphicParams As Boolean
		Dim bUserParams As Boolean
		PopulatePersonalPreferences = True
		bGraphicParams = False
		bUserParams = False

		Try
			objXmlTextReader = New XmlTextReader(mstrApplicationPath & "WelleRioPreferences.xml")
			objXmlTextReader.Read()
		Catch
			Exit Function
		End Try

		' Set the white space to no white space
		objXmlTextReader.WhitespaceHandling = WhitespaceHandling.None

		With objXmlTextReader
			Do While .Read()
				Select Case .NodeType
					Case XmlNodeType.Element
						Select Case .Name
							Case "NewDataSet"

							' The GraphicParameters section is tracked but none of its values are
							' read here.
							Case "GraphicParameters"
								bGraphicParams = True

							Case "UserParameters"
								bUserParams = True

							Case Else
								If .LineNumber <> 2 Then

									strElementName = .Name

								End If

						End Select

					Case XmlNodeType.Text
						If bUserParams Then
							Select Case strElementName

								Case "Username"
									mstrUserName = .Value

							End Select

						End If

					Case XmlNodeType.EndElement
						Select Case .Name

							Case "NewDataSet"
							Case "GraphicParameters"
								bGraphicParams = False
							Case "UserParameters"
								bUserParams = False

						End Select

				End Select

			Loop

			If Not (objXmlTextReader Is Nothing) Then
				objXmlTextReader.Close()
			End If

		End With

	End Function


	''' <summary>
	''' Returns the local machine clock through Date.Now; no database is queried.
	''' </summary>
	Public Function ServerDateTime() As DateTime

		Dim dteDateTime As DateTime

		dteDateTime = Date.Now

		ServerDateTime = dteDateTime

	End Function

	''' <summary>
	''' Overwrites WelleRioConfiguration.xml with one DatabaseParameters row whose column names
	''' match the elements PopulateConfigParameters reads; the default DataSet name gives the
	''' NewDataSet root it expects.
	''' </summary>
	Public Function SaveNewConfigParameters() As Boolean


		Dim rsConfig As New DataSet
		Dim rowSingleParameters As DataRow

		'Create a DataSet to Save the data
		rsConfig.Namespace = "WelleRioConfiguration"
		With rsConfig.Tables.Add("DatabaseParameters")
			' Create the columns in the table
			With .Columns
				.Add("DatabaseType", Type.GetType("System.String"))
				.Add("DatabasePath", Type.GetType("System.String"))
				.Add("DatabaseConnection", Type.GetType("System.String"))
				.Add("DatabaseSecurity", Type.GetType("System.String"))
			End With

		End With

		'Create a DataRow to fill the DataTable
		rowSingleParameters = rsConfig.Tables("DatabaseParameters").NewRow

		'Populate the fields
		rowSingleParameters("DatabaseType") = IIf(mbAccessDatabase = True, "Access", "SQL")
		rowSingleParameters("DatabasePath") = mstrDatabasePath
		' For Access the provider text is written instead of the expanded string, so reloading
		' does not append a second Data source.
		rowSingleParameters("DatabaseConnection") = IIf(mbAccessDatabase = True, mstrDatabaseProvider, mstrConn)
		rowSingleParameters("DatabaseSecurity") = mstrDatabasePassword

		'Add the Row to the DataTable
		rsConfig.Tables("DatabaseParameters").Rows.Add(rowSingleParameters)

		'Write the XML file to the current application path
		Try
			rsConfig.WriteXml(mstrApplicationPath & "WelleRioConfiguration.xml")
			SaveNewConfigParameters = True
		Catch
			MsgBox("Unable to update configuration file with new database connection details.", MsgBoxStyle.Critical, mstrMessageCaption)
			SaveNewConfigParameters = False

		End Try

		rsConfig = Nothing

	End Function

	''' <summary>
	''' Posts the given form fields to requestURL with WebClient; the response is not used, and any
	''' error returns False.
	''' </summary>
	Function PostMailDetails(ByVal requestURL As String, ByVal sRecipient As String, _
							ByVal sRedirect As String, ByVal sSubject As String, _
							ByVal sFirstName As String, ByVal sLastName As String, ByVal sEmail As String) As Boolean

		On Error GoTo PostMailDetails_ERR

		Dim ret() As Byte
		Dim s As String

		PostMailDetails = True

		Dim req As NameValueCollection = New NameValueCollection()

		req.Add("recipient", sRecipient)
		req.Add("redirect", sRedirect)
		req.Add("subject", sSubject)
		req.Add("first name", sFirstName)
		req.Add("last name", sLastName)
		req.Add("Email", sEmail)

		Dim wc As WebClient
		wc = New WebClient

		ret = wc.UploadValues(requestURL, "POST", req)

		Exit Function

PostMailDetails_ERR:
		PostMailDetails = False

	End Function


	''' <summary>
	''' Sends an HTML message from sMailUser to sTo through the given SMTP server; any failure
	''' returns False after disposing the message and client.
	''' </summary>
	Public Function SendMail( _
	ByVal bMailSSL As Boolean, _
		 ByVal sMailUser As String, _
		 ByVal sMailPWD As String, _
			  ByVal bMailAuth As Boolean, _
			 ByVal sMailServer As String, _
			 ByVal sFrom As String, _
			ByVal sTo As String, _
			 ByVal sCC As String, _
			 ByVal sSubject As String, _
			 ByVal sBody As String, _
				hashImages As Hashtable _
				 ) As Boolean

		On Error GoTo SendMail_ERR

		Dim message As MailMessage = New MailMessage(sMailUser, sTo)

		Dim client As SmtpClient = New SmtpClient(sMailServer)

		SendMail = True


		message.Subject = sSubject
		message.IsBodyHtml = True
		message.Body = sBody

		' Credentials are attached only when authentication is requested; otherwise the client
		' keeps its default credential setting.
		If bMailAuth Then
			client.UseDefaultCredentials = False
			client.Credentials = New Net.NetworkCredential(sMailUser, sMailPWD)
		End If

		'http://systemnetmail.com/faq/4.4.aspx
		If bMailSSL Then client.EnableSsl = True
		' Errors raised while sending jump to SendMail_ERR, which disposes whatever objects were
		' created.
		client.Send(message)
		message.Dispose()
		client.Dispose()

		Exit Function

SendMail_ERR:
		SendMail = False
		If Not message Is Nothing Then message.Dispose()
		If Not client Is Nothing Then client.Dispose()

	End Function

End Module
