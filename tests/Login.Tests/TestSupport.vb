Option Strict Off

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The SQL Server stand-in (started if it is not listening) and, per test class, a database made from the
''' shipped script.sql with mntParams as the login creates it; the login reads its configuration file from
''' Application.StartupPath, the folder of the process's exe: the login runs in a process of its own started from
''' the test output folder (Scenario), as a user starts it from the program folder.
''' </summary>
Public Class LoginDb
    Public Const Server As String = "127.0.0.1,14333"
    Public Const Master As String = "Data Source=" & Server & ";User ID=sa;Password=WelleRio#1;Database=master"
    Private Shared mServer As Process
    Public ReadOnly Name As String
    Public ReadOnly ConnectionString As String

    Public Sub New()
        EnsureServer()
        Name = NewName()
        Using cn As New SqlClient.SqlConnection(Master)
            cn.Open()
            Call New SqlClient.SqlCommand("CREATE DATABASE [" & Name & "]", cn).ExecuteNonQuery()
        End Using
        ConnectionString = "Data Source=" & Server & ";User ID=sa;Password=WelleRio#1;Database=" & Name & ";"
        Using cn As New SqlClient.SqlConnection(ConnectionString)
            cn.Open()
            Call New SqlClient.SqlCommand(IO.File.ReadAllText(AppFile("script.sql")), cn).ExecuteNonQuery()
        End Using
        'mntParams as the login itself creates and seeds it (Activated 0)
        ResetLogin()
        mstrConn = ConnectionString
        PopulateMailSettings()
    End Sub

    Public Shared Function NewName() As String
        Return "LoginTests" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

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

    Public Function Scalar(sql As String, ParamArray values() As Object) As Object
        Using cn As New SqlClient.SqlConnection(ConnectionString)
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Shared Function Listening() As Boolean
        Try
            Using c As New Net.Sockets.TcpClient()
                c.Connect("127.0.0.1", 14333)
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>A path in the repository the test runs from.</summary>
    Public Shared Function RepoFile(ParamArray parts() As String) As String
        Dim dir As String = AppFile("")
        Do While dir IsNot Nothing AndAlso Not IO.Directory.Exists(IO.Path.Combine(dir, "006_WelleRioLogin"))
            dir = IO.Path.GetDirectoryName(dir)
        Loop
        Return IO.Path.Combine({dir}.Concat(parts).ToArray())
    End Function

    Public Shared Sub EnsureServer()
        If Listening() Then Exit Sub
        Dim dll As String = IO.Directory.GetFiles(RepoFile("stubs", "SqlServer", "bin"), "*.dll", IO.SearchOption.AllDirectories).First(Function(f) IO.Path.GetFileName(f) = "SqlServerStandIn.dll" OrElse IO.Path.GetFileName(f) = "SqlServer.dll")
        Dim data As String = IO.Path.Combine(IO.Path.GetTempPath(), "login-sql-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(data)
        mServer = Process.Start(New ProcessStartInfo("dotnet", """" & dll & """ --port 14333 --instance WELLERIO --data """ & data & """") With {.UseShellExecute = False})
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not mServer.HasExited Then mServer.Kill()
        For i As Integer = 1 To 100
            If Listening() Then Exit Sub
            Threading.Thread.Sleep(200)
        Next
        Throw New Exception("SQL Server stand-in did not start")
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
''' Answers the forms a job opens: a WinForms timer on the job's thread acts once on each awaited form
''' (posted, so the timer keeps running in nested dialogs) and closes every message box, keeping its text.
''' </summary>
Public Class FormDriver
    Private ReadOnly mTimer As New Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly mActions As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly mSeen As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Shown As New List(Of Type)

    Public Sub New()
        AddHandler mTimer.Tick, AddressOf OnTick
        mTimer.Start()
    End Sub

    Public Sub OnForm(Of T As Form)(act As Action(Of T))
        mActions(GetType(T)) = Sub(f) act(DirectCast(f, T))
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse mSeen.Contains(f) Then Continue For
            If f.GetType().FullName = "System.Windows.Forms.MessageBox+MessageBoxForm" Then
                mSeen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Console.WriteLine("MSG " & Messages.Last().Replace(vbCrLf, " ").Replace(vbLf, " "))
                f.DialogResult = DialogResult.OK
            Else
                mSeen.Add(f)
                Shown.Add(f.GetType())
                Console.WriteLine("SHOWN " & f.GetType().Name)
                If mActions.ContainsKey(f.GetType()) Then
                    Dim act As Action(Of Form) = mActions(f.GetType())
                    f.BeginInvoke(New MethodInvoker(Sub() act(f)))
                Else
                    f.Close()
                End If
            End If
        Next
    End Sub

    ''' <summary>Runs a job on its own UI thread with a driver, failing if it has not ended in time.</summary>
    Public Shared Function Run(setup As Action(Of FormDriver), job As Action) As FormDriver
        Dim err As Exception = Nothing
        Dim d As FormDriver = Nothing
        Dim t As New Threading.Thread(Sub()
                                          d = New FormDriver
                                          Try
                                              setup(d)
                                              job()
                                          Catch ex As Exception
                                              err = ex
                                          Finally
                                              d.mTimer.Stop()
                                          End Try
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromSeconds(90)) Then Throw New TimeoutException("job did not end; messages: " & String.Join(" | ", d.Messages))
        If err IsNot Nothing Then Throw New Exception(err.ToString(), err)
        Return d
    End Function
End Class

''' <summary>
''' The login in a process of its own from the test output folder (the test assembly is also an exe), so that
''' Application.StartupPath is that folder. The process runs the login's Sub Main with a FormDriver answering
''' the forms, then reports the message boxes, the forms shown and the login's state, one per line.
''' </summary>
Public Module Scenario
    ''' <summary>Runs a scenario: "login" user password | "wizard" server-user password database | "activate" key.</summary>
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
        Dim d As FormDriver = FormDriver.Run(
            Sub(drv)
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
                    Case "activate"
                        drv.OnForm(Of frmMinITActivate)(Sub(f)
                                                            f.txtActivationKey.Text = args(1)
                                                            f.btnActivate.PerformClick()
                                                            f.btnCancel.PerformClick()
                                                        End Sub)
                End Select
            End Sub,
            Sub() modWelleRioLogin.Main())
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
