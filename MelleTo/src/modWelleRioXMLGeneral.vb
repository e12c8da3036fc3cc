' Loads the database settings from WelleRioConfiguration.xml in the startup folder into shared
' Velvidex fields. When the type is Access it builds a Jet OLE DB connection string, passes it to
' CalreTia's general settings, and then reads the user name from WelleRioPreferences.xml. Both
' readers walk the XML as a flat stream: an Element node sets a section flag or records the
' current element name, and the next Text node is read according to that name while the flag is
' set. The two save functions write the same values back with DataSet.WriteXml, using table and
' column names that the readers match. Every file path here depends on mstrApplicationPath, which
' PopulateConfigParameters sets first.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Imports System.Globalization
Imports System.Windows.Forms

Module modWelleRioXMLGeneral

    Public dsReference As DataSet
    Public dsTemp As DataSet
    Private mstrLoadMessage As String
    Private mstrErrorMessage As String


    Public Function PopulateConfigParameters() As Boolean

        Dim i As Integer = 1
        Dim xrTemp As XmlTextReader
        Dim bFileExists As Boolean = False
        Dim bConnectionsTag As Boolean = False
        Dim bParameterTag As Boolean = False
        Dim strElementName As String

        ' Captures the current culture's name and number separators in shared fields before any
        ' file is read.
        Velvidex.mstrRegionalSetting = CultureInfo.CurrentCulture.ToString
        Velvidex.mstrThousandSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
        Velvidex.mstrDecimalSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' The trailing separator lets file names be appended directly, as the readers and writers
        ' do.
        Velvidex.mstrApplicationPath = Application.StartupPath & IO.Path.DirectorySeparatorChar

        Try
            xrTemp = New XmlTextReader(Velvidex.mstrApplicationPath & "WelleRioConfiguration.xml") 'Load the XML document into an XMLtextreader
            ' With no resolver, the reader does not fetch external resources such as a DTD.
            xrTemp.XmlResolver = Nothing
            ' The first Read is inside the Try so that a missing or unreadable file is caught
            ' here. The function then exits with its default result of False, because the result
            ' was never assigned.
            xrTemp.Read()
        Catch
            MsgBox("Could not load the welleRio configuration file." & vbNewLine & "Unable to proceed with the application.", Constants.vbOKOnly Or Constants.vbExclamation, "WelleRio")
            Exit Function
        End Try
        xrTemp.WhitespaceHandling = WhitespaceHandling.None


        Try
        ' The whole loop is guarded, so malformed XML partway through is reported the same way as
        ' a missing file.
        Do While xrTemp.Read
            'Read the XMLfile, and do something according to the items that are being read.
            Select Case xrTemp.NodeType
                Case XmlNodeType.Whitespace
        
                Case XmlNodeType.Element 'This reads anything that is linked to the appropriate label tags.
                    Select Case xrTemp.Name
                        Case "NewDataSet"
                        Case "DatabaseParameters"
                            bConnectionsTag = True
                        Case Else
                            If (xrTemp.LineNumber <> 2) Then
                                strElementName = xrTemp.Name
                            End If
                    End Select

                Case XmlNodeType.Text

                    ' Text counts only inside DatabaseParameters. It is matched to the most
                    ' recently opened element, and an empty element yields no Text node, so its
                    ' field keeps its earlier value.
                    If bConnectionsTag = True Then
                        If strElementName = "DatabaseType" Then
                            ' Only the exact text "Access" sets the flag. Any other value leaves
                            ' the flag as it was rather than clearing it.
                            If xrTemp.Value = "Access" Then
                                Velvidex.mbAccessDatabase = True
                            End If
                        End If
                        If strElementName = "DatabasePath" Then
                            Velvidex.mstrDatabasePath = xrTemp.Value
                        End If
                        If strElementName = "DatabaseConnection" Then
                            Velvidex.mstrConn = xrTemp.Value
                            ' The raw configured string is kept separately because mstrConn is
                            ' extended below with the data source and password.
                            ' SaveNewConfigParameters writes back this unexpanded copy.
                            Velvidex.mstrDatabaseProvider = Velvidex.mstrConn
                        End If
                        If strElementName = "DatabaseSecurity" Then
                            Velvidex.mstrDatabasePassword = xrTemp.Value
                        End If
                    End If

                Case XmlNodeType.EndElement
                    Select Case xrTemp.Name
                        Case "NewDataSet"
                        Case "DatabaseParameters"
                            bConnectionsTag = False
                        Case Else

                    End Select
            End Select
        Loop
        Catch
            ' Closing the reader on failure releases the file before the function exits with
            ' False.
            xrTemp.Close()
            MsgBox("Could not load the welleRio configuration file." & vbNewLine & "Unable to proceed with the application.", Constants.vbOKOnly Or Constants.vbExclamation, "WelleRio")
            Exit Function
        End Try

        If Not xrTemp Is Nothing Then
            xrTemp.Close()
        End If
        xrTemp = Nothing

        ' Worked example: with no path and no connection given, the result is
        ' "Microsoft.Jet.OLEDB.4.0;Data source = <startup folder>\Access\welleRio.mdb;".
        If Velvidex.mbAccessDatabase Then
            If Velvidex.mstrDatabasePath = "" Then
                Velvidex.mstrDatabasePath = Velvidex.mstrApplicationPath & "Access\welleRio.mdb"
            End If
            If Velvidex.mstrConn = "" Then
                Velvidex.mstrConn = "Microsoft.Jet.OLEDB.4.0;"
            End If
            ' Ensures a separator, so a configured "Provider=X" becomes "Provider=X;" before the
            ' data source key is appended.
            If VB.Right(Velvidex.mstrConn, 1) <> ";" Then
                Velvidex.mstrConn &= ";"
            End If
            Velvidex.mstrConn &= "Data source = " & Velvidex.mstrDatabasePath & ";"
            If Velvidex.mstrDatabasePassword <> "" Then
                ' The stored value goes through GetDatabasePassword, and its result, not the
                ' stored text, is what goes into the connection string.
                Dim strDatabasePassword As String = GetDatabasePassword(Velvidex.mstrDatabasePassword)
                Velvidex.mstrConn &= "Persist Security Info=False;Jet OLEDB:Database Password=" & strDatabasePassword & ";"
            End If
        End If

        ' The preferences loader, as shown, always returns True, so the result hinges on the
        ' configuration file loading.
        ' CalreTia reads its connection from these settings.
        CalreTia.Setup.GeneralSettings = New CalreTia.GeneralSettings(Velvidex.mstrConn, Velvidex.mbAccessDatabase, Now, Velvidex.mstrMessageCaption)

        PopulateConfigParameters = PopulatePersonalPreferences()

    End Function

    Private Function PopulatePersonalPreferences() As Boolean

        Dim xrTemp As XmlTextReader
        Dim bFileExists As Boolean = False
        Dim bGraphicParamsTag As Boolean = False
        Dim bSelectionParamsTag As Boolean = False
        Dim strElementName As String
        Dim i As Integer

        ' Setting True first means every exit reports success, including a missing preferences
        ' file.
        PopulatePersonalPreferences = True

        Try
            xrTemp = New XmlTextReader(Velvidex.mstrApplicationPath & "WelleRioPreferences.xml") 'Load the XML document into an XMLtextreader
            xrTemp.XmlResolver = Nothing
            xrTemp.Read()
        Catch
            ' A missing or unreadable preferences file is not an error, and the user name keeps
            ' whatever value it already had.
            Exit Function
        End Try
        xrTemp.WhitespaceHandling = WhitespaceHandling.None


        ' This loop has no Try, so malformed XML here throws out through PopulateConfigParameters
        ' to its caller.
        Do While xrTemp.Read
            'Read the XMLfile, and do something according to the items that are being read.
            Select Case xrTemp.NodeType
                Case XmlNodeType.Whitespace

                Case XmlNodeType.Element 'This reads anything that is linked to the appropriate label tags.
                    Select Case xrTemp.Name
                        Case "NewDataSet"
                        Case "GraphicParameters"
                            bGraphicParamsTag = True
                        Case "UserParameters"
                            bSelectionParamsTag = True
                        Case Else
                            If (xrTemp.LineNumber <> 2) Then
                                strElementName = xrTemp.Name
                            End If
                    End Select

                Case XmlNodeType.Text
                    If bSelectionParamsTag = True Then
                        i = 0
                        Select Case strElementName

                            ' Username inside UserParameters is the only preference applied. Text
                            ' under any other element is passed over.
                            Case "Username"
                                Velvidex.VelvidexUser.UserName = xrTemp.Value

                        End Select
                    End If

                Case XmlNodeType.EndElement
                    Select Case xrTemp.Name
                        Case "NewDataSet"
                        Case "GraphicParameters"
                            bGraphicParamsTag = False
                        Case "UserParameters"
                            bSelectionParamsTag = False
                        Case Else

                    End Select
            End Select
        Loop

        If Not xrTemp Is Nothing Then
            xrTemp.Close()
        End If
        xrTemp = Nothing

    End Function

    Public Function SavePersonalPreferences() As Boolean

        ' Builds a one-table, one-row DataSet whose table and column names match the ones
        ' PopulatePersonalPreferences looks for, so the saved file can be read back.
        Dim xmlWriteSettings As New DataSet
        Dim xmlWriteUserParameters As DataTable
        Dim xmlNewRow As DataRow

        ' The namespace becomes the default xmlns on the written root. The reader matches on Name,
        ' which carries no prefix for a default namespace, so element matching is unaffected.
        xmlWriteSettings.Namespace = "WelleRioPreferences"

        With xmlWriteSettings.Tables
            xmlWriteUserParameters = .Add("UserParameters")
            With xmlWriteUserParameters
                .Columns.Add("Username", Type.GetType("System.String"))
            End With

            xmlNewRow = xmlWriteUserParameters.NewRow()
            xmlNewRow("Username") = Velvidex.VelvidexUser.UserName
            xmlWriteUserParameters.Rows.Add(xmlNewRow)

        End With

        ' Write failures are silently ignored. The function result is never assigned, so callers
        ' receive False whether or not the file was written.
        Try
            xmlWriteSettings.WriteXml(Velvidex.mstrApplicationPath & "WelleRioPreferences.xml")
        Catch
            'no issue.
        End Try


        xmlWriteSettings = Nothing

    End Function

    Public Function SaveNewConfigParameters() As Boolean

        ' Rebuilds the whole configuration file from the shared fields, replacing any content it
        ' had.
        Dim xmlWriteSettings As New DataSet
        Dim xmlWriteDatabaseParameters As DataTable
        Dim xmlNewRow As DataRow

        xmlWriteSettings.Namespace = "WelleRioConfiguration"

        With xmlWriteSettings.Tables
            xmlWriteDatabaseParameters = .Add("DatabaseParameters")
            With xmlWriteDatabaseParameters
                .Columns.Add("DatabaseType", Type.GetType("System.String"))
                .Columns.Add("DatabasePath", Type.GetType("System.String"))
                .Columns.Add("DatabaseConnection", Type.GetType("System.String"))
                .Columns.Add("DatabaseSecurity", Type.GetType("System.String"))
            End With

            xmlNewRow = xmlWriteDatabaseParameters.NewRow()
            ' Writes "SQL" when the database is not Access. On reload, any value other than
            ' "Access" leaves the Access flag unset.
            xmlNewRow("DatabaseType") = IIf(Velvidex.mbAccessDatabase, "Access", "SQL")
            xmlNewRow("DatabasePath") = Velvidex.mstrDatabasePath
            ' Writes the provider copy rather than mstrConn, so reloading does not append the data
            ' source and password a second time.
            xmlNewRow("DatabaseConnection") = Velvidex.mstrDatabaseProvider
            xmlNewRow("DatabaseSecurity") = Velvidex.mstrDatabasePassword
            xmlWriteDatabaseParameters.Rows.Add(xmlNewRow)

        End With

        ' Both outcomes return True. A failed write is reported only through the message box.
        Try
            xmlWriteSettings.WriteXml(Velvidex.mstrApplicationPath & "WelleRioConfiguration.xml")
            SaveNewConfigParameters = True
        Catch
            MsgBox("Unable to update configuration file with new license key details. License will need re-entering in WelleRio.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "WelleRio")
            SaveNewConfigParameters = True

        End Try

        xmlWriteSettings = Nothing

    End Function


End Module
