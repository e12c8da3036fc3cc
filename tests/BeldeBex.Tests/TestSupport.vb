Option Strict Off

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One database per test class on the SQL Server stand-in, made from the shipped schema script,
''' and user maintenance's module state pointed at it as Sub Main leaves it after the licence check.
''' </summary>
Public Class UserMaintenanceDb
    Implements IDisposable

    Private Shared mServer As Process
    Public ReadOnly ConnectionString As String
    Public ReadOnly OfficeFolder As String

    Public Sub New()
        Dim root As String = RepoRoot()
        EnsureServer(root)
        Dim name As String = "BeldeBexTests" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim master As String = "Data Source=127.0.0.1,14333;User ID=sa;Password=WelleRio#1;Database=master"
        Using cn As New SqlClient.SqlConnection(master)
            cn.Open()
            Call New SqlClient.SqlCommand("CREATE DATABASE [" & name & "]", cn).ExecuteNonQuery()
        End Using
        ConnectionString = "Data Source=127.0.0.1,14333;User ID=sa;Password=WelleRio#1;Database=" & name
        Dim script As String = IO.Path.Combine(root, "build", "script.sql")
        If Not IO.File.Exists(script) Then script = IO.Path.Combine(root, "006_WelleRioLogin", "src", "script.sql")
        Using cn As New SqlClient.SqlConnection(ConnectionString)
            cn.Open()
            For Each batch As String In Text.RegularExpressions.Regex.Split(IO.File.ReadAllText(script), "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
                If batch.Trim() <> "" Then Call New SqlClient.SqlCommand(batch, cn).ExecuteNonQuery()
            Next
        End Using
        OfficeFolder = IO.Path.Combine(IO.Path.GetTempPath(), name & "-office")
        IO.Directory.CreateDirectory(OfficeFolder)
        Environment.SetEnvironmentVariable("WELLERIO_OFFICE_OUT", OfficeFolder)
    End Sub

    ''' <summary>Module state as Sub Main leaves it: SQL Server mode, administrator 1 logged in, licence check cleared.</summary>
    Public Sub Apply(Optional licenceUsers As Integer = 0)
        mbAccessDatabase = False
        mstrConn = ConnectionString
        mbLicenceCheckOn = False
        mbLicenceFailure = False
        mintLicenceUsers = licenceUsers
        mintCurrentUsers = 0
        mstrCurrentUserId = "1"
        mstrCurrentPassword = "changeme"
    End Sub

    Public Function Query(sql As String, ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        Using cn As New SqlClient.SqlConnection(ConnectionString)
            Dim cmd As New SqlClient.SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Call New SqlClient.SqlDataAdapter(cmd).Fill(dt)
        End Using
        Return dt
    End Function

    Public Sub Execute(sql As String, ParamArray values() As Object)
        Using cn As New SqlClient.SqlConnection(ConnectionString)
            cn.Open()
            Dim cmd As New SqlClient.SqlCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>A person saved through 007's own Person class; returns the new id.</summary>
    Public Function AddPerson(surname As String, forenames As String, Optional email As String = "") As Integer
        Dim p As New Person(False, ConnectionString)
        p.PersonSurname = surname
        p.PersonForenames = forenames
        p.PersonEmail = email
        If Not p.Update(0, True) Then Throw New Exception("person not saved")
        Return p.PersonId
    End Function

    ''' <summary>A user saved through 007's own User class, with the person's id.</summary>
    Public Sub AddUser(id As Integer, userName As String, password As String, access As Integer)
        Dim u As New User(False, ConnectionString)
        u.UserId = id
        u.UserName = userName
        u.UserPassword = password
        u.UserAccess = access
        If Not u.Update(id, True) Then Throw New Exception("user not saved")
    End Sub

    Private Shared Function RepoRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
        Do While dir IsNot Nothing AndAlso Not IO.Directory.Exists(IO.Path.Combine(dir, "007_BeldeBex"))
            dir = IO.Path.GetDirectoryName(dir)
        Loop
        Return dir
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

    Private Shared Sub EnsureServer(root As String)
        If Listening() Then Exit Sub
        Dim dll As String = IO.Directory.GetFiles(IO.Path.Combine(root, "stubs", "SqlServer", "bin"), "SqlServer*.dll", IO.SearchOption.AllDirectories).First(Function(f) IO.Path.GetFileName(f) = "SqlServerStandIn.dll" OrElse IO.Path.GetFileName(f) = "SqlServer.dll")
        Dim data As String = IO.Path.Combine(IO.Path.GetTempPath(), "beldebex-sql-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(data)
        mServer = Process.Start(New ProcessStartInfo("dotnet", """" & dll & """ --port 14333 --instance WELLERIO --data """ & data & """") With {.UseShellExecute = False})
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not mServer.HasExited Then mServer.Kill()
        For i As Integer = 1 To 100
            If Listening() Then Exit Sub
            Threading.Thread.Sleep(200)
        Next
        Throw New Exception("SQL Server stand-in did not start")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

''' <summary>
''' Answers the forms a job opens: a WinForms timer on the job's thread acts once on each awaited
''' form (posting the action so the timer keeps running in nested dialogs) and closes every message
''' box, keeping its text.
''' </summary>
Public Class FormDriver
    Private ReadOnly mTimer As New Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly mActions As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly mSeen As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)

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
                f.DialogResult = DialogResult.OK
            ElseIf mActions.ContainsKey(f.GetType()) Then
                mSeen.Add(f)
                Dim act As Action(Of Form) = mActions(f.GetType())
                mActions.Remove(f.GetType())
                f.BeginInvoke(New MethodInvoker(Sub() act(f)))
            End If
        Next
    End Sub

    Public Sub [Stop]()
        mTimer.Stop()
    End Sub

    ''' <summary>Runs a job on its own UI thread with a driver, failing if it has not ended in time.</summary>
    Public Shared Function Run(setup As Action(Of FormDriver), job As Action) As List(Of String)
        Dim err As Exception = Nothing
        Dim messages As List(Of String) = Nothing
        Dim t As New Threading.Thread(Sub()
                                          Dim d As New FormDriver
                                          messages = d.Messages
                                          Try
                                              setup(d)
                                              job()
                                          Catch ex As Exception
                                              err = ex
                                          Finally
                                              d.Stop()
                                          End Try
                                      End Sub)
        t.IsBackground = True
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromSeconds(90)) Then Throw New TimeoutException("job did not end; messages: " & String.Join(" | ", messages))
        If err IsNot Nothing Then Throw New Exception(err.ToString(), err)
        Return messages
    End Function

    ''' <summary>Calls a form's (or module's) own event handler by name.</summary>
    Public Shared Sub Click(target As Object, handler As String)
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, New Object() {Nothing, EventArgs.Empty})
    End Sub
End Class
