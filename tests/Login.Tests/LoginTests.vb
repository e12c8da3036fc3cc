Option Strict Off

''' <summary>Behind activation: the test's own database holds the Activated row as an activation leaves it.</summary>
Public Class LoginTests
    Implements IClassFixture(Of LoginDb)

    Private ReadOnly mDb As LoginDb

    Public Sub New(db As LoginDb)
        mDb = db
        ' Marks the database as activated before each test, so the scenarios start past activation
        ' and reach the login.
        mDb.Execute("update mntParams set mntParamValue='1' where mntParamName='Activated'")
        mDb.WriteConfig()
        PlaceHolder()
        ' Started is also called here with its result dropped. Each test then checks Started for
        ' what its own run launched.
        Started()
    End Sub

    <Fact>
    Public Sub Administrator_StartsMainProgramWithUserAndPassword()
        ' Scenario.Run returns the program's output lines. Lines starting with "MSG " are the
        ' messages it showed.
        Dim result As List(Of String) = Scenario.Run("login", "admin", "changeme")
        Dim startedPrograms As List(Of String()) = Started()

        Assert.Empty(result.Where(Function(l) l.StartsWith("MSG ")))
        Assert.Contains("USERID 1", result)
        Assert.Single(startedPrograms)
        ' The main program is started once, with the user id and password as its only two
        ' arguments.
        Assert.Equal({"/user=1", "/pwd=changeme"}, startedPrograms(0))
    End Sub

    <Fact>
    Public Sub WrongPassword_IsRefusedAndNothingStarts()
        Dim result As List(Of String) = Scenario.Run("login", "admin", "wrong1")

        Assert.Equal({"MSG Incorrect password details entered."}, result.Where(Function(l) l.StartsWith("MSG ")))
        ' A bare "USERID " line means no user id was set after the refused login.
        Assert.Contains("USERID ", result)
        Assert.Empty(Started())
    End Sub

    <Fact>
    Public Sub EmptyUserName_IsAskedForAndNothingStarts()
        Dim result As List(Of String) = Scenario.Run("login", "", "changeme")

        Assert.Equal({"MSG Please enter a username for the application."}, result.Where(Function(l) l.StartsWith("MSG ")))
        Assert.Empty(Started())
    End Sub

    <Fact>
    Public Sub DisabledUser_IsRefused()
        ' Adds user 2 with mntUserDisabled set to 1 and a valid password, so only the disabled
        ' flag can explain the refusal.
        mDb.Execute("INSERT INTO mntUser (mntUserId, mntUserName, mntUserPassword, mntUserAccess, mntUserLevel, mntUserDisabled) VALUES (@p0, @p1, @p2, 1, 0, 1)", 2, "jbloggs", "secret1")

        Dim result As List(Of String) = Scenario.Run("login", "jbloggs", "secret1")

        Assert.Equal({"MSG User account has been disabled."}, result.Where(Function(l) l.StartsWith("MSG ")))
        Assert.Contains("USERID ", result)
        Assert.Empty(Started())
    End Sub
End Class

''' <summary>First start: the shipped configuration (empty connection) runs the database wizard.</summary>
Public Class FirstStartTests

    <Fact>
    Public Sub Wizard_CreatesDatabaseFromScript_AndConfigurationHoldsConnection()
        ' A new database name for this run, so the wizard has to create the database rather than
        ' reuse one.
        Dim name As String = LoginDb.NewName("LoginTests")
        ' Overwrites the configuration with the shipped file, whose empty connection makes the
        ' start run the wizard.
        IO.File.Copy(LoginDb.RepoFile("WelleRioLogin", "src", "WelleRioConfiguration.xml"), LoginDb.AppFile("WelleRioConfiguration.xml"), True)
        LoginDb.EnsureServer()

        Dim result As List(Of String) = Scenario.Run("wizard", "sa", "WelleRio#1", name)

        Dim config As String = IO.File.ReadAllText(LoginDb.AppFile("WelleRioConfiguration.xml"))
        Assert.Empty(result.Where(Function(l) l.StartsWith("MSG ")))
        Assert.Contains("SHOWN frmMinITActivate", result)
        Assert.Contains("User ID=sa;", config)
        Assert.Contains("Database=" & name & ";", config)
        Using cn As New SqlClient.SqlConnection(LoginDb.Master.Replace("Database=master", "Database=" & name))
            cn.Open()
            ' The created database must hold the expected schema version, the default admin
            ' password, and Activated 0, which is what sends a later start to the activation
            ' dialog.
            Assert.Equal("1.0", New SqlClient.SqlCommand("SELECT mntDatabaseVersion FROM mntConfiguration", cn).ExecuteScalar())
            Assert.Equal("changeme", New SqlClient.SqlCommand("SELECT mntUserPassword FROM mntUser WHERE mntUserName = 'admin'", cn).ExecuteScalar())
            Assert.Equal("0", New SqlClient.SqlCommand("SELECT mntParamValue FROM mntParams WHERE mntParamName = 'Activated'", cn).ExecuteScalar())
        End Using
    End Sub
End Class

''' <summary>In front of activation: Activated 0 shows the activation dialog, which refuses an invalid key and mails a request.</summary>
Public Class ActivationTests
    Implements IClassFixture(Of LoginDb)

    Private ReadOnly mDb As LoginDb

    Public Sub New(db As LoginDb)
        mDb = db
        mDb.WriteConfig()
    End Sub

    <Fact>
    Public Sub InvalidKey_IsRefused_AndMainExits()
        Dim result As List(Of String) = Scenario.Run("activate", "ABCDEFGHIJKLMNOPQRSTUV")

        Assert.Equal({"MSG Invalid activation key entered."}, result.Where(Function(l) l.StartsWith("MSG ")))
        Assert.Contains("ACTIVATED 0", result)
        Assert.DoesNotContain("SHOWN frmWelleRioLogin", result)
        ' Activated stays "0" in the table after the invalid key.
        Assert.Equal("0", mDb.Execute("SELECT mntParamValue FROM mntParams WHERE mntParamName = 'Activated'"))
    End Sub

    <Fact>
    Public Sub SendRequest_MailsTheRequestThroughTheMailServer_AndActivatesNothing()
        ' Starts the mail server stub with bash and waits for its start script to finish before
        ' any mail is sent.
        Process.Start(New ProcessStartInfo("bash", """" & LoginDb.RepoFile("stubs", "Smtp", "start.sh") & """") With {.UseShellExecute = False}).WaitForExit()
        Dim folder As String = Environment.GetEnvironmentVariable("WELLERIO_OFFICE_OUT")
        ' Falls back to an office-out folder under the temp path when the environment variable is
        ' unset.
        If String.IsNullOrEmpty(folder) Then folder = IO.Path.Combine(IO.Path.GetTempPath(), "office-out")
        IO.Directory.CreateDirectory(folder)
        ' Records the mail files already present, so Except can pick out the one new mail
        ' afterwards.
        Dim mails() As String = IO.Directory.GetFiles(folder, "smtp-*.eml")
        ' Joins every mntParams row into one string, so comparing the before and after strings
        ' shows the request changed no parameter.
        Dim params As Func(Of String) = Function() String.Join(";", mDb.Query("SELECT * FROM mntParams ORDER BY mntId").Rows.Cast(Of DataRow).Select(Function(r) String.Join("=", r.ItemArray)))
        Dim paramsBefore As String = params()

        Dim result As List(Of String) = Scenario.Run("request", "Acme Ltd", "jane@acme.example")

        Assert.Equal({"MSG Activation request sent."}, result.Where(Function(l) l.StartsWith("MSG ")))
        Assert.Contains("ACTIVATED 0", result)
        Assert.DoesNotContain("SHOWN frmWelleRioLogin", result)
        Assert.Equal(paramsBefore, params())
        ' Single requires exactly one new .eml file.
        Dim mail As String = IO.File.ReadAllText(IO.Directory.GetFiles(folder, "smtp-*.eml").Except(mails).Single())
        Assert.Contains("From: wellerio@localhost", mail)
        Assert.Contains("To: support@wellerio.example", mail)
        Assert.Contains("Subject: welleRio activation request", mail)
        Assert.Contains("Company: Acme Ltd", mail)
        Assert.Contains("Email: jane@acme.example", mail)
    End Sub
End Class
