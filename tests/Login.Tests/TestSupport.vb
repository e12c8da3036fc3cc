Option Strict Off

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The SQL Server stand-in (started if it is not listening) and, per test class, a database made from the
''' shipped script.sql with mntParams as the login creates it; the login reads its configuration file from
''' Application.StartupPath, the folder of the process's exe: the login runs in a process of its own started from
''' the test output folder (Scenario), as a user starts it from the program folder.
''' </summary>
Public Class LoginDb
    Inherits StandInDatabase

    Public Sub New()
        MyBase.New("LoginTests")
        'mntParams as the login itself creates and seeds it (Activated 0)
        ResetLogin()
        mstrConn = ConnectionString
        PopulateMailSettings()
    End Sub

    ''' <summary>A file beside the login program (the test output folder).</summary>
    Public Shared Function AppFile(name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
    End Function

    ''' <summary>The login's module state as a fresh start has it.</summary>
    Public Shared Sub ResetLogin()
        mstrUserId = "" : mstrUserName = "" : mstrPassword = ""
        mbAccessDatabase = False : mstrConn = "" : mstrDatabasePath = "" : mstrDatabasePassword = ""
        mstrApplication = "Lornero WelleRio" : mnActivated = 0
    End Sub

    ''' <summary>The configuration file pointing at this database, written by the login's own writer.</summary>
    Public Sub WriteConfig()
        ResetLogin()
        mstrApplicationPath = AppFile("") & IO.Path.DirectorySeparatorChar
        mstrConn = ConnectionString
        SaveNewConfigParameters()
        ResetLogin()
    End Sub
End Class

''' <summary>
''' Processes whose command line names the main program beside the login, read from /proc.
''' The test places a placeholder script under the main program's name, so that the process the
''' login's Shell starts can be seen with its arguments.
''' </summary>
Public Module MainProgram
    Public ReadOnly Property ExePath As String
        Get
            Return LoginDb.AppFile("Lornero WelleRio.exe")
        End Get
    End Property

    Public Sub PlaceHolder()
        IO.File.WriteAllText(ExePath, "#!/bin/sh" & vbLf & "sleep 60" & vbLf)
        Process.Start("chmod", "+x """ & ExePath & """").WaitForExit()
    End Sub

    ''' <summary>Arguments after the exe path of each started main program; the processes are ended.</summary>
    Public Function Started() As List(Of String())
        Dim found As New List(Of String())
        For Each dir As String In IO.Directory.GetDirectories("/proc")
            Dim pid As Integer
            If Not Integer.TryParse(IO.Path.GetFileName(dir), pid) Then Continue For
            Dim argv() As String
            Try
                argv = IO.File.ReadAllText(IO.Path.Combine(dir, "cmdline")).TrimEnd(Chr(0)).Split(Chr(0))
            Catch
                Continue For
            End Try
            Dim i As Integer = Array.IndexOf(argv, ExePath)
            If i < 0 Then Continue For
            found.Add(argv.Skip(i + 1).ToArray())
            Try
                Process.GetProcessById(pid).Kill()
            Catch
            End Try
        Next
        Return found
    End Function
End Module

''' <summary>
''' The login in a process of its own from the test output folder (the test assembly is also an exe), so that
''' Application.StartupPath is that folder. The process runs the login's Sub Main with an Answerer answering
''' the forms (and closing the others), then reports the message boxes, the forms shown and the login's state, one per line.
''' </summary>
Public Module Scenario
    ''' <summary>Runs a scenario: "login" user password | "wizard" server-user password database | "activate" key | "request" company e-mail.</summary>
    Public Function Run(ParamArray args() As String) As List(Of String)
        Dim exe As String = LoginDb.AppFile("Login.Tests.exe")
        Dim output As String = LoginDb.AppFile("scenario.txt")
        IO.File.Delete(output)
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .WorkingDirectory = IO.Path.GetDirectoryName(exe)}
        psi.EnvironmentVariables("LOGIN_SCENARIO_OUT") = output
        Using p As Process = Process.Start(psi)
            If Not p.WaitForExit(90000) Then p.Kill()
        End Using
        If Not IO.File.Exists(output) Then Return New List(Of String)
        Return IO.File.ReadAllLines(output).ToList()
    End Function

    Public Sub Main(args() As String)
        Console.SetOut(New IO.StreamWriter(Environment.GetEnvironmentVariable("LOGIN_SCENARIO_OUT")) With {.AutoFlush = True})
        Dim shown As List(Of Type) = Nothing
        Dim messages As List(Of String) = Answerer.Run(
            Sub(drv)
                shown = drv.Shown
                drv.Others = Sub(f) f.Close()
                Select Case args(0)
                    Case "login"
                        drv.OnForm(Of frmWelleRioLogin)(Sub(f)
                                                            f.txtUsername.Text = args(1)
                                                            f.txtPassword.Text = args(2)
                                                            f.btnOK.PerformClick()
                                                            If args(1) = "" Then f.btnCancel.PerformClick()
                                                        End Sub)
                    Case "wizard"
                        drv.OnForm(Of AltaVik.WelvoNex)(Sub(w) DriveWizard(w, args(1), args(2), args(3)))
                        drv.OnForm(Of frmMinITActivate)(Sub(f) f.btnCancel.PerformClick())
                    Case "request"
                        drv.OnForm(Of frmMinITActivate)(Sub(f)
                                                            f.txtCompany.Text = args(1)
                                                            f.txtEmail.Text = args(2)
                                                            f.btnSendRequest.PerformClick()
                                                            f.btnCancel.PerformClick()
                                                        End Sub)
                    Case "activate"
                        drv.OnForm(Of frmMinITActivate)(Sub(f)
                                                            f.txtActivationKey.Text = args(1)
                                                            f.btnActivate.PerformClick()
                                                            f.btnCancel.PerformClick()
                                                        End Sub)
                End Select
            End Sub,
            Sub() modWelleRioLogin.Main())
        For Each m As String In messages
            Console.WriteLine("MSG " & m.Replace(vbCrLf, " ").Replace(vbLf, " "))
        Next
        For Each t As Type In shown
            Console.WriteLine("SHOWN " & t.Name)
        Next
        Console.WriteLine("USERID " & mstrUserId)
        Console.WriteLine("ACTIVATED " & mnActivated)
    End Sub

    ''' <summary>The wizard's pages through their own controls: the listed server, SQL login, a new database, Finish.</summary>
    Private Sub DriveWizard(w As AltaVik.WelvoNex, user As String, password As String, database As String)
        Dim nextButton As Button = w.Controls("next")
        Dim serverPage As AltaVik.servers = w.Controls.OfType(Of AltaVik.servers).Single()
        Dim serverList As ComboBox = serverPage.Controls("sqlServers")
        serverPage.GetType().GetMethod("sqlServers_DropDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(serverPage, {serverList, EventArgs.Empty})
        serverList.SelectedItem = serverList.Items.Cast(Of String).First(Function(s) s.ToUpper().EndsWith("\WELLERIO"))
        nextButton.PerformClick()

        Dim loginPage As AltaVik.credentials = w.Controls.OfType(Of AltaVik.credentials).Single()
        loginPage.Controls("sqlUsername").Text = user
        loginPage.Controls("sqlPassword").Text = password
        nextButton.PerformClick()

        Dim databasePage As AltaVik.databases = w.Controls.OfType(Of AltaVik.databases).Single()
        CType(databasePage.Controls("createDatabaseTitle"), RadioButton).Checked = True
        databasePage.Controls("createDatabase").Text = database
        nextButton.PerformClick()

        CType(w.Controls("cancel"), Button).PerformClick()
    End Sub
End Module
